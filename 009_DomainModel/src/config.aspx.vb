' The page shows and saves the store's settings: SMTP mail, recipient list, theme, price group,
' default partner, object, operator, currency and goods group, SEO text, page size and a mask of
' visible columns. On the first request, Page_Load fills the lists from app settings and database
' tables and selects the stored values from m_configuration. Page_PreRender then fills the text
' boxes and checkboxes. On postback, btnOK_Click builds a new ECommerceConfiguration from the form
' and saves it through the user database. btnTest_Click sends a test mail using the form's SMTP
' values without saving them.
Imports System.Resources
Imports System.Configuration
Imports System.Text
Imports System.Web.UI.WebControls
Imports Configurations
Imports Tools

Partial Public Class Store_Admin_Config
    Inherits PageBase

    ''' <summary>
    ''' Page_Load sets this on every request, postbacks included, so event handlers that run after
    ''' Load can use it.
    ''' </summary>
    Private res As ResourceManager

    ''' <summary>
    ''' Runs only on the first load, because on postbacks view state keeps the items. Each list is
    ''' bound first and then given its stored value, since a selection needs its item to exist.
    ''' Currency uses the currency text as both value and label.
    ''' </summary>
    Private Sub InitDropDownLists()

        Dim UserID As String = Session("userID")
        Dim objectsDataSet As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM Objects ORDER BY Name")

        cmbObjects.DataSource = objectsDataSet
        cmbObjects.DataValueField = "ID"
        cmbObjects.DataTextField = "Name"
        cmbObjects.DataBind()

        cmbObjects.SelectedValue = m_configuration.ObjectID

        Dim partnersDataSet As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM Partners ORDER BY Company")

        cmbPartners.DataSource = partnersDataSet
        cmbPartners.DataValueField = "ID"
        cmbPartners.DataTextField = "Company"
        cmbPartners.DataBind()

        cmbPartners.SelectedValue = m_configuration.PartnerID

        Dim operatorsDataSet As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM Users ORDER BY Name")

        cmbOperators.DataSource = operatorsDataSet
        cmbOperators.DataValueField = "ID"
        cmbOperators.DataTextField = "Name"
        cmbOperators.DataBind()

        cmbOperators.SelectedValue = m_configuration.OperatorID

        Dim currencyDataSet As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM Currencies ORDER BY Currency")

        cmbCurrency.DataSource = currencyDataSet
        cmbCurrency.DataTextField = "Currency"
        cmbCurrency.DataValueField = "Currency"
        cmbCurrency.DataBind()

        cmbCurrency.SelectedValue = m_configuration.Currency

        ' Wholesale is stored as 0 and retail as 1. The numbered entries 1 to 8 get values 2 to 9,
        ' so the entry shown as 3 saves PriceGroup 4.
        cmbPriceGroup.Items.Add(New ListItem(res.GetString("strWholeSalePrice"), 0))
        cmbPriceGroup.Items.Add(New ListItem(res.GetString("strRetailPrice"), 1))

        For i As Integer = 1 To 8
            cmbPriceGroup.Items.Add(New ListItem(i, i + 1))
        Next

        cmbPriceGroup.SelectedValue = m_configuration.PriceGroup
        Dim GroupID As Integer = m_configuration.DefaultGroupID

        ' A stored DefaultGroupID of -1 falls back to group 1 for the preselection.
        If (GroupID = -1) Then GroupID = 1

        ' Goods groups whose ID appears in StoreHiddenGoodGroups are left out, so they cannot be
        ' picked as the default.
        Dim DefaultGoodGroupDataSet As DataSet = m_usrData.userDatabase.ExecuteDataset("SELECT * FROM GoodsGroups " &
            "WHERE ID NOT IN (SELECT * FROM StoreHiddenGoodGroups) ORDER BY Name")

        cmbDefaultGoodGroup.DataSource = DefaultGoodGroupDataSet
        cmbDefaultGoodGroup.DataTextField = "Name"
        cmbDefaultGoodGroup.DataValueField = "ID"
        cmbDefaultGoodGroup.DataBind()

        cmbDefaultGoodGroup.SelectedValue = GroupID
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ThemesArr() As String = New String() {}
        Dim i As Integer
        res = New ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)
        lblPort.Text = res.GetString("strPort") & ": "

        If Not IsPostBack Then
            'Themes
            Dim Themes As String = ConfigurationManager.AppSettings("Themes")
            ' The Themes setting is a comma-separated list. Pieces are added as written, without
            ' trimming, so "A, B" gives an item " B".
            ThemesArr = Themes.Split(","c)

            For i = 0 To ThemesArr.Length - 1
                cmbTheme.Items.Add(ThemesArr(i))
            Next

            lblPartner.Text = res.GetString("Partner") & ": "
            lblObject.Text = res.GetString("Object") & ": "
            lblOperator.Text = res.GetString("User") & ": "
            ' Text is appended here only on the first load. Labels keep their text in view state,
            ' so appending on every postback would repeat the colon.
            lblCurrency.Text += ": "
            lblPriceGroup.Text += ": "
            lblDeliveryNote.Text += ": "
            lblPageSize.Text += ": "

            InitDropDownLists()
        End If
    End Sub

    Protected Sub btnUpload_Click(sender As Object, e As System.EventArgs) Handles btnUpload.Click

        ' A Demo value of 0 allows uploading and any other value goes to Demo.aspx. Passing False
        ' to Redirect does not end the response, so the handler still runs to its end.
        If (CType(ConfigurationManager.AppSettings("Demo"), Integer) = 0) Then

            Response.Redirect("ConfigUpload.aspx", False)

        Else

            Response.Redirect("Demo.aspx", False)

        End If

    End Sub

    ''' <summary>
    ''' Only a Demo value of exactly 1 blocks saving here, while uploading is blocked for any value
    ''' other than 0.
    ''' </summary>
    Protected Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click

        Dim i As Integer
        Dim Recipients As String = ""

        Dim arr() As String = New String() {}
        Dim config As New ECommerceConfiguration
        Dim sb As StringBuilder

        msgBox.Visible = True

        If (CType(ConfigurationManager.AppSettings("Demo"), Integer) = 1) Then

            Response.Redirect("Demo.aspx", False)

        Else

            Try
                res = New ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)
                ' Each entry is trimmed and blank ones are dropped. " a@x , ,b@y" becomes
                ' "a@x,b@y," and the trailing comma is cut off further down.
                arr = tbMailsList.Text.Split(","c)

                For i = 0 To arr.Length - 1
                    arr(i) = arr(i).Trim()
                    If (arr(i) <> "") Then
                        Recipients += arr(i) & ","
                    End If
                Next

                ' With no usable recipient the handler warns and exits before saving. Exiting here
                ' also skips the nGoods cache clearing below.
                If (Recipients = "") Then
                    msgBox.Text = res.GetString("strAlertStoreConfigNotSuccessful")
                    msgBox.Mode = Controls_MessageBox.MessageMode.Warning
                    tbMailsList.Text = ""
                    Exit Sub
                Else
                    ' Builds an 8-character mask. Positions 0, 3, 5 and 6 come from the
                    ' checkboxes, and positions 1, 2, 4 and 7 are fixed at 1. With no boxes ticked
                    ' the mask is "01101001". Page_PreRender reads the same four positions back.
                    sb = New StringBuilder
                    If (CheckBoxField1.Checked = True) Then
                        sb.Append("1")
                    Else
                        sb.Append("0")
                    End If
                    sb.Append("11") 'Code, Name fields are always visible
                    If (CheckBoxField4.Checked = True) Then
                        sb.Append("1")
                    Else
                        sb.Append("0")
                    End If
                    sb.Append("1") 'Price field is always visible
                    If (CheckBoxField5.Checked = True) Then
                        sb.Append("1")
                    Else
                        sb.Append("0")
                    End If
                    If (CheckBoxField6.Checked = True) Then
                        sb.Append("1")
                    Else
                        sb.Append("0")
                    End If
                    sb.Append("1") 'Operations field is always visible

                    Recipients = Recipients.Remove(Recipients.Length - 1, 1)

                    ' Host and port are saved as one string, for example "mail" and "25" become
                    ' "mail:25".
                    config.SmtpHost = tbSmtpHost.Text & ":" & tbPort.Text
                    config.SmtpUser = tbSmtpUser.Text
                    config.SmtpPassword = tbSmtpPassword.Text
                    config.SmtpSubject = tbSmtpSubject.Text
                    config.SmtpSender = tbSmtpSender.Text
                    config.MailsList = Recipients
                    config.PageTheme = cmbTheme.SelectedValue
                    config.PriceGroup = cmbPriceGroup.SelectedValue
                    config.DeliveryNote = tbDeliveryNote.Text
                    config.PartnerID = cmbPartners.SelectedValue
                    config.ObjectID = cmbObjects.SelectedValue
                    config.OperatorID = cmbOperators.SelectedValue
                    config.Currency = cmbCurrency.SelectedValue
                    config.DefaultGroupID = cmbDefaultGoodGroup.SelectedValue

                    config.KIN = tbKIN.Text

                    'SEO
                    config.PageTitle = tbTitle.Text
                    config.SeoKeywords = tbKeywords.Text
                    config.SeoDescription = tbDescription.Text

                    config.PageSize = tbPageSize.Text
                    config.Columns = sb.ToString()

                    ' The boolean result of SaveConfiguration decides between the success message
                    ' and the alert.
                    If (config.SaveConfiguration(m_usrData.userDatabase)) Then
                        msgBox.Mode = Controls_MessageBox.MessageMode.Message
                        msgBox.Text = res.GetString("strAlertStoreConfigSuccessful")
                    Else
                        msgBox.Mode = Controls_MessageBox.MessageMode.Alert
                        msgBox.Text = res.GetString("strAlertStoreConfigNotSuccessful")
                    End If
                End If
                ' The cached and session nGoods values are dropped after every save attempt that
                ' reaches this point, whether it succeeded or failed.
                Cache.Remove("nGoods")
                Session("nGoods") = Nothing

            Catch exc As Exception
                msgBox.Text = res.GetString("strAlertStoreConfigNotSuccessful")
                msgBox.Mode = Controls_MessageBox.MessageMode.Warning
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Uses the form values directly, with host and port kept separate and the recipient text
    ''' passed unfiltered. Nothing is saved and the Demo setting is not checked.
    ''' </summary>
    Protected Sub btnTest_Click(sender As Object, e As System.EventArgs) Handles btnTest.Click

        Dim mailer As New Mailer

        msgBox.Visible = True

        Dim cfg As New EmailConfiguration

        cfg.SmtpHost = tbSmtpHost.Text
        cfg.SmtpPort = tbPort.Text
        cfg.SmtpUser = tbSmtpUser.Text
        cfg.SmtpPassword = tbSmtpPassword.Text
        cfg.SmtpSender = tbSmtpSender.Text
        cfg.SmtpSubject = tbSmtpSubject.Text
        cfg.Recipients = tbMailsList.Text
        cfg.Message = "This is SMTP test e-mail!"

        If (mailer.SendAdminEmail(cfg)) Then
            msgBox.Mode = Controls_MessageBox.MessageMode.Message
            msgBox.Text = res.GetString("strSMTPTestAlert")
        Else
            msgBox.Mode = Controls_MessageBox.MessageMode.Alert
            msgBox.Text = res.GetString("strSMTPTestFailedAlert")
        End If

    End Sub

    ''' <summary>
    ''' PreRender runs after Load and after the click handlers. Fields are filled from the stored
    ''' configuration only on the first request; on postbacks they keep what the user typed.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As Global.System.EventArgs) Handles Me.PreRender
        Dim field As String
        If Not (IsPostBack) Then
            tbSmtpHost.Text = m_configuration.SmtpHost
            tbPort.Text = m_configuration.SmtpPort
            tbSmtpUser.Text = m_configuration.SmtpUser
            ' A password-mode TextBox does not render its Text, so the stored password is written
            ' to the value attribute instead.
            tbSmtpPassword.Attributes.Add("value", m_configuration.SmtpPassword)
            tbSmtpSender.Text = m_configuration.SmtpSender
            tbSmtpSubject.Text = m_configuration.SmtpSubject
            tbMailsList.Text = m_configuration.MailsList
            cmbTheme.SelectedValue = m_configuration.PageTheme
            tbDeliveryNote.Text = m_configuration.DeliveryNote
            tbKIN.Text = m_configuration.KIN
            'SEO
            tbTitle.Text = m_configuration.PageTitle
            tbDescription.Text = m_configuration.SeoDescription
            tbKeywords.Text = m_configuration.SeoKeywords

            tbPageSize.Text = m_configuration.PageSize
            field = m_configuration.Columns

            ' Reads positions 0, 3, 5 and 6 of the mask written by btnOK_Click, so Columns needs
            ' at least seven characters. Any box whose position is not "1" stays unticked.
            If (field(0) = "1") Then CheckBoxField1.Checked = True
            If (field(3) = "1") Then CheckBoxField4.Checked = True
            If (field(5) = "1") Then CheckBoxField5.Checked = True
            If (field(6) = "1") Then CheckBoxField6.Checked = True
        End If
    End Sub

End Class
