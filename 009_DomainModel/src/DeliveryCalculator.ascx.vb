' Drives a delivery price calculator form. On first load it fills labels from the Dictionary
' resources, binds the recipient and service lists from text files downloaded from URLs in
' appSettings, and binds a weight list. On every load it rebinds the weight list to suit the
' chosen service and the pallet box, then preselects a weight from the DeliveryCalculationDetails
' held in session. Submit posts the chosen options as a code page 1251 form to the calculator URL
' in appSettings, pulls the message and price out of the tagged reply, stores the price in session
' and shows both. Page_Load requires that session entry, and btnBack_Click removes it.
Imports System
Imports System.Resources
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.Serialization
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports DomainModel
Imports Operations

Public Class DeliveryCalculator
    Inherits PageBase
    Implements IRequiresSessionState

    ''' <summary>
    ''' Every label and button text is looked up by key in Resources.Dictionary, and each lookup
    ''' follows the thread's current UI culture.
    ''' </summary>
    Public res As New ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)

    ''' <summary>
    ''' Upper bound for the whole-kilogram list built by GetWeight, giving the items 0.5 and 1
    ''' through 1000.
    ''' </summary>
    Private Const MAX_WEIGHT_STANDARD_PACKAGE As Int16 = 1000
    Private Goodsweight As String = "0"

#Region "METHODS"
    ''' <summary>
    ''' Downloads a settlement list over HTTP and maps each line's name to its ID. For the line
    ''' "42=a&gt;Varna" the entry is "varna" mapped to "42". Any exception ends reading and returns
    ''' the entries gathered so far. This covers a failed download, which leaves the list empty, and
    ''' a line without '='.
    ''' </summary>
    Private Function ReadFile(ByVal url As String) As ListDictionary
        Dim client As WebClient = New WebClient()
        Dim objectsList As New ListDictionary
        Dim myStreamReader As StreamReader
        Try
            Dim myStream As Stream = client.OpenRead(url)
            ' The file is decoded as code page 1251, which must match how it is stored, or
            ' non-Latin names come out garbled.
            myStreamReader = New StreamReader(myStream, Encoding.GetEncoding(1251), False, 1000)
            ' Seeded after the download opens but before any line is read. A file line that yields
            ' this same key is therefore skipped by the Contains check, and this entry stays
            ' first.
            objectsList.Add("гр. софия", 68134)
            While myStreamReader.Peek >= 0
                Dim str As String = myStreamReader.ReadLine().ToLower
                Dim key As String = Me.GetString(str)
                Dim value As String = Me.GetID(str)

                ' The first occurrence of a name wins. ListDictionary.Add would throw on a
                ' repeated key.
                If Not objectsList.Contains(key) Then
                    objectsList.Add(key, value)
                End If
            End While
            myStreamReader.Dispose()
            myStreamReader.Close()
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try

        Return objectsList
    End Function

    ''' <summary>
    ''' Uses the same line format as ReadFile but has no seeded entry and no duplicate check. A
    ''' repeated key makes ListDictionary.Add throw, and the empty Catch turns that into an early
    ''' end that returns the entries read before it.
    ''' </summary>
    Private Function ReadFileServices(ByVal url As String) As ListDictionary
        Dim client As WebClient = New WebClient()
        Dim objectsList As New ListDictionary
        Dim myStreamReader As StreamReader
        Try
            Dim myStream As Stream = client.OpenRead(url)
            myStreamReader = New StreamReader(myStream, Encoding.GetEncoding(1251), False, 1000)
            While myStreamReader.Peek >= 0
                Dim str As String = myStreamReader.ReadLine().ToLower
                Dim key As String = Me.GetString(str)
                Dim value As String = Me.GetID(str)

                objectsList.Add(key, value)
            End While
            myStreamReader.Dispose()
            myStreamReader.Close()
        Catch ex As Exception
        End Try

        Return objectsList
    End Function

    ''' <summary>
    ''' Returns the text before the first '='. With no '=', IndexOf gives -1 and Remove throws
    ''' ArgumentOutOfRangeException, which the callers' Catch blocks absorb.
    ''' </summary>
    Private Function GetID(ByVal id As String) As String
        Dim length As Integer = id.Length()
        Dim startIndex As Integer = id.IndexOf("=")
        Return id.Remove(startIndex, length - startIndex)
    End Function

    ''' <summary>
    ''' Returns the text after the first '&gt;'. With no '&gt;', the start is -1 + 1 = 0, so the
    ''' whole line is returned.
    ''' </summary>
    Private Function GetString(ByVal str As String) As String
        Dim textStart As Integer = str.IndexOf(">") + 1
        Return str.Remove(0, textStart)
    End Function

    ''' <summary>
    ''' Builds the fine-grained weight list: "0.5 kg." followed by one item per whole kilogram, so
    ''' upto = 1000 gives 1001 items.
    ''' </summary>
    Private Function GetWeight(ByVal upto As Integer) As ListDictionary
        Dim objectsList As New ListDictionary
        objectsList.Add("0.5 kg.", 0.5)
        For id As Integer = 1 To upto
            objectsList.Add(CStr(id) + " kg.", id)
        Next

        Return objectsList
    End Function

    ''' <summary>
    ''' Each value is the band's upper bound, and that bound is what the weight preselection in
    ''' Page_Load matches against.
    ''' </summary>
    Private Function GetWeightCity() As ListDictionary
        Dim objectsList As New ListDictionary
        objectsList.Add("0.5 - 5 kg.", 5)
        objectsList.Add("6 - 20 kg.", 20)
        objectsList.Add("21 - 50 kg.", 50)
        objectsList.Add("51 - 80 kg.", 80)
        objectsList.Add("81 - 500 kg.", 500)
        objectsList.Add("501 - 1000 kg.", 1000)
        objectsList.Add("до 2000 kg.", 2000)
        Return objectsList
    End Function

    ''' <summary>
    ''' Cargo bands are also keyed by upper bound. The smallest value is 500, so a weight of 120
    ''' preselects the first band, "500".
    ''' </summary>
    Private Function GetWeightCargo() As ListDictionary
        Dim objectsList As New ListDictionary

        objectsList.Add("100 - 500 kg.", 500)
        objectsList.Add("501 - 750 kg.", 750)
        objectsList.Add("751 - 1000 kg.", 1000)
        objectsList.Add("1001 - 1500 kg.", 1500)
        objectsList.Add("1501 - 2000 kg.", 2000)
        objectsList.Add("4001 - 6000 kg.", 6000)

        Return objectsList
    End Function

    ''' <summary>
    ''' A single-band list that replaces any service list while the pallet box is checked.
    ''' </summary>
    Private Function GetWeightPallets() As ListDictionary
        Dim objectsList As New ListDictionary

        objectsList.Add("1 - 600 kg.", 600)
        Return objectsList
    End Function
#End Region
    Protected WithEvents ScriptManagerProxy1 As System.Web.UI.ScriptManagerProxy
    Protected WithEvents imgSpeedy As System.Web.UI.WebControls.Image
    Protected WithEvents lnkSpeedy As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblVolumeAlert As System.Web.UI.WebControls.Label
    Protected WithEvents lblSpeedyPayment As System.Web.UI.WebControls.Label
    Protected WithEvents lblYourWeight As System.Web.UI.WebControls.Label
    Protected WithEvents lblYourInsPrice As System.Web.UI.WebControls.Label
    Protected WithEvents lblSNDR As System.Web.UI.WebControls.Label
    Protected WithEvents SNDR As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblRCPT As System.Web.UI.WebControls.Label
    Protected WithEvents RCPT As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblSERVICE As System.Web.UI.WebControls.Label
    Protected WithEvents SERVICE As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblDOC As System.Web.UI.WebControls.Label
    Protected WithEvents chkDOC As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents lblWEIGHT As System.Web.UI.WebControls.Label
    Protected WithEvents WEIGHT As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblVOLUME As System.Web.UI.WebControls.Label
    Protected WithEvents VOLUME As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents lblPAL As System.Web.UI.WebControls.Label
    Protected WithEvents chkPAL As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lblINS As System.Web.UI.WebControls.Label
    Protected WithEvents chkINS As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents lblFRAG As System.Web.UI.WebControls.Label
    Protected WithEvents chkFRAG As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents lblVAL As System.Web.UI.WebControls.Label
    Protected WithEvents VAL As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents regValue As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents lblCurrency As System.Web.UI.WebControls.Label
    Protected WithEvents Submit As Controls_Button
    Protected WithEvents btnBack As Controls_Button
    Protected WithEvents lblAlert As System.Web.UI.WebControls.Label

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region "Web event Methods"
    ''' <summary>
    ''' Handlers are attached in Init so they exist before the postback event stage, which runs
    ''' after Load. Controls_Button exposes its inner link button as customLinkButton.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        AddHandler Submit.customLinkButton.Click, AddressOf Submit_Click
        AddHandler btnBack.customLinkButton.Click, AddressOf btnBack_Click
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' This session entry is needed on every request, not only the first. Without it, the
        ' Details reads below throw NullReferenceException.
        Dim Details As DeliveryCalculationDetails = CType(Session.Item("DeliveryCalculationDetails"), DeliveryCalculationDetails)
        ' Texts and the three bound lists are set only on first load. On postbacks they come back
        ' from view state.
        If (Page.IsPostBack = False) Then
            lblVolumeAlert.Text = res.GetString("strAlertVolume")

            lblYourWeight.Text = res.GetString("strWeight") + "  " + Details.CalculatedWeight.ToString() + " kg."
            lblYourInsPrice.Text = res.GetString("lblYourInsPrice") + "  " + Format(Details.CalculatedPrice, "0.00") + " " + Details.Currency

            lblSNDR.Text = res.GetString("lblSNDR")
            lblRCPT.Text = res.GetString("lblRCPT")

            lblDOC.Text = res.GetString("lblDOC")
            lblWEIGHT.Text = res.GetString("lblWEIGHT")
            lblVOLUME.Text = res.GetString("lblVOLUME")
            lblFRAG.Text = res.GetString("lblFRAG")
            lblPAL.Text = res.GetString("lblPAL")
            lblINS.Text = res.GetString("lblINS")
            lblVAL.Text = res.GetString("lblVAL")
            ' Uses non-short-circuit And, so both userConfiguration flags are read. The suffix is
            ' added only when both are True.
            If m_usrData.userConfiguration.VATRegistration And m_usrData.userConfiguration.VATPrice Then
                lblVAL.Text &= res.GetString("lblVALWithVAT")
            End If
            lblSERVICE.Text = res.GetString("lblSERVICE")
            lblSpeedyPayment.Text = res.GetString("lblSpeedyPayment")

            Me.imgSpeedy.ImageUrl = "~/App_Themes/" + Me.Theme + "/Speedy.gif"

            ' Binding is only configured here. The single Me.DataBind at the end binds WEIGHT,
            ' RCPT and SERVICE together, and "key" and "value" resolve to the Key and Value of
            ' each DictionaryEntry.
            WEIGHT.DataSource = GetWeight(MAX_WEIGHT_STANDARD_PACKAGE)
            WEIGHT.DataTextField = "key"
            WEIGHT.DataValueField = "value"

            RCPT.DataSource = ReadFile(ConfigurationManager.AppSettings("settlements").ToString)
            RCPT.DataTextField = "key"
            RCPT.DataValueField = "value"

            SERVICE.DataSource = ReadFileServices(ConfigurationManager.AppSettings("services").ToString)
            SERVICE.DataTextField = "key"
            SERVICE.DataValueField = "value"

            lblCurrency.Text = Details.Currency

            Me.DataBind()
        End If
        ' Button texts are reset on every request.
        Me.Submit.Text = res.GetString("btnCalculate")
        Me.btnBack.Text = res.GetString("Back")

        ' The weight the user chose in the list shown last; kept below when the same list is shown again.
        Dim shownWeights As String = String.Join(";", From item As ListItem In WEIGHT.Items Select item.Value)
        Dim chosenWeight As String = WEIGHT.SelectedValue

        ' On postbacks, SelectedValue already holds the posted choice because list data loads
        ' before Load. On first load it is the first service after DataBind. A value not listed
        ' here leaves WEIGHT as it was, and visibility set by an earlier case stays in force
        ' because Visible is kept in view state.
        Select Case Me.SERVICE.SelectedValue
            Case "9"
                WEIGHT.DataSource = GetWeightCity()
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()
            Case "7"
                WEIGHT.DataSource = GetWeightCity()
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()
            Case "6"
                WEIGHT.DataSource = GetWeightCity()
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()
            Case "8"
                WEIGHT.DataSource = GetWeightCity()
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()
            ' Hides the document option and shows the pallet option. This is the only case that
            ' makes chkPAL visible.
            Case "4"
                WEIGHT.DataSource = GetWeightCargo()
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()
                lblDOC.Visible = False
                chkDOC.Visible = False
                lblPAL.Visible = True
                chkPAL.Visible = True
            ' Shows the whole-kilogram list and hides the volume and pallet inputs. The pallet box
            ' is also cleared, so the pallet list below cannot apply.
            Case "2"
                WEIGHT.DataSource = GetWeight(MAX_WEIGHT_STANDARD_PACKAGE)
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()

                lblVOLUME.Visible = False
                VOLUME.Visible = False

                lblPAL.Visible = False
                chkPAL.Visible = False
                chkPAL.Checked = False
            Case "3"
                WEIGHT.DataSource = GetWeight(MAX_WEIGHT_STANDARD_PACKAGE)
                WEIGHT.DataTextField = "key"
                WEIGHT.DataValueField = "value"
                WEIGHT.DataBind()

                lblVOLUME.Visible = False
                VOLUME.Visible = False

                lblPAL.Visible = False
                chkPAL.Visible = False
                chkPAL.Checked = False

        End Select

        ' Runs after the service switch, so it overrides it. Checked reflects the posted box
        ' state, which is loaded before Load.
        If chkPAL.Checked = True Then
            WEIGHT.DataSource = GetWeightPallets()
            WEIGHT.DataTextField = "key"
            WEIGHT.DataValueField = "value"
            WEIGHT.DataBind()
        End If

        ' The chosen value must match an item value in WEIGHT. Weights up to 0.5 pick "0.5";
        ' others round up to whole kilograms, so 2.3 becomes "3". Band lists hold only band upper
        ' bounds such as "5" or "20", so there the first item at or above the weight is taken: 6
        ' picks "20". A weight above the list's last item matches no item. A postback showing the
        ' same list again keeps the weight the user chose in it.
        Dim weightValue As String
        If (Details.CalculatedWeight <= 0.5) Then
            weightValue = "0.5"
        Else
            weightValue = CStr(CInt(Math.Ceiling(Details.CalculatedWeight)))
        End If
        ' The loop replaces the rounded value whenever some item is at least the weight. The
        ' rounded value survives only otherwise: 1200.4 on the 0.5–1000 list stays "1201".
        For Each item As ListItem In WEIGHT.Items
            If CDbl(item.Value) >= Details.CalculatedWeight Then
                weightValue = item.Value
                Exit For
            End If
        Next
        ' Compares the value sequences from before and after rebinding. A changed service or
        ' pallet state yields a different list, so the page falls back to the computed weight.
        If Page.IsPostBack AndAlso shownWeights = String.Join(";", From item As ListItem In WEIGHT.Items Select item.Value) Then
            weightValue = chosenWeight
        End If
        ' ListControl throws ArgumentOutOfRangeException when the value matches no item in a
        ' non-empty list.
        WEIGHT.SelectedValue = weightValue

        ' VAL is prefilled only once, so a value typed by the user survives postbacks.
        If (Page.IsPostBack = False) Then
            VAL.Value = Format(Details.CalculatedPrice, "0.00")
        End If
    End Sub

    ''' <summary>
    ''' Clears two session keys and redirects. Passing False lets the request finish instead of
    ''' aborting the thread.
    ''' </summary>
    Protected Sub btnSelectPrice_Click(ByVal sender As Object, ByVal e As EventArgs)
        Session.Remove("CalculatedPrice")
        Session.Remove("CalculatedWeight")
        Response.Redirect("order.aspx", False)
    End Sub

    ''' <summary>
    ''' Removing the details means Page_Load fails if this page is requested again before they are
    ''' stored anew.
    ''' </summary>
    Protected Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs)
        Session.Remove("DeliveryCalculationDetails")
        Response.Redirect("order.aspx", False)
    End Sub

    ''' <summary>
    ''' Posts the form to the external calculator and shows its reply. Checkbox flags are sent as
    ''' "Y" or "N". INS carries VAL only when insurance is checked, while VAL is sent whenever the
    ''' field is non-empty and as "0" otherwise.
    ''' </summary>
    Protected Sub Submit_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim fragile As String = "N"
        Dim isDocument As String = "N"
        Dim insuranceValue As String = "0"
        Dim isPallets As String = "N"
        Dim value As String = "0"

        ' Insurance without a declared value marks the validator invalid so its message shows, and
        ' no request is sent.
        If chkINS.Checked = True And VAL.Value = "" Then
            regValue.IsValid = False

        Else
            If chkFRAG.Checked = True Then
                fragile = "Y"
            End If
            If chkDOC.Checked = True Then
                isDocument = "Y"
            End If
            If chkINS.Checked = True Then
                insuranceValue = VAL.Value
            End If

            If chkPAL.Checked = True Then
                isPallets = "Y"
            End If

            If VAL.Value <> "" Then
                value = VAL.Value
            End If

            Dim request As WebRequest = WebRequest.Create(ConfigurationManager.AppSettings("outsidecalc").ToString)
            Dim formEncoding As Encoding = Encoding.GetEncoding(1251)
            ' Field values are URL-encoded in code page 1251 to match the byte encoding of the
            ' body. VOLUME is always sent as 0, and the appSettings values are appended without
            ' encoding.
            Dim post As String = "SNDR=" & HttpUtility.UrlEncode(Me.SNDR.SelectedValue, formEncoding) + "&RCPT=" & HttpUtility.UrlEncode(Me.RCPT.SelectedValue, formEncoding) + "&SERVICE=" & HttpUtility.UrlEncode(Me.SERVICE.SelectedValue, formEncoding) _
                                & "&WEIGHT=" & HttpUtility.UrlEncode(Me.WEIGHT.SelectedValue, formEncoding) & "&VOLUME=0&DOC=" + isDocument + "&FRAG=" + fragile _
                                + "&INS=" + HttpUtility.UrlEncode(insuranceValue, formEncoding) + "&PAL=" + isPallets + "&VAL=" + HttpUtility.UrlEncode(value, formEncoding) + "&SNDRID=" + ConfigurationManager.AppSettings("SNDRID").ToString + "&SNDROBJECTID=" _
                                + ConfigurationManager.AppSettings("SNDROBJECTID").ToString + "&COD=" + ConfigurationManager.AppSettings("COD").ToString + "&WEBMODULE=" + ConfigurationManager.AppSettings("WEBMODULE").ToString
            Dim bytes() As Byte = Encoding.GetEncoding(1251).GetBytes(post)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            ' ContentLength is the byte count after encoding, and it must be set before
            ' GetRequestStream opens the body.
            request.ContentLength = bytes.Length
            Dim stream As Stream = request.GetRequestStream()
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()
            Dim response As WebResponse = request.GetResponse()
            stream = response.GetResponseStream()
            Dim streamTextReader As StreamReader
            ' The reply is decoded as code page 1251 as well.
            streamTextReader = New StreamReader(stream, Encoding.GetEncoding(1251), False)
            Dim output As String = streamTextReader.ReadToEnd()
            Dim message As String = output

            ' The response must hold both ErrorMsg tags; if either is missing, IndexOf gives -1
            ' and Remove throws. For "<r><ErrorMsg>OK</ErrorMsg></r>" the steps below leave message =
            ' "OK".
            Dim index As Integer = message.IndexOf("<ErrorMsg>")
            ':://///// ErrorMsg
            message = message.Remove(0, index)

            message = message.Replace("<ErrorMsg>", "")

            index = message.IndexOf("</ErrorMsg>")
            Dim length As Integer = message.Length
            message = message.Remove(index, length - index)

            ':://///// SpeedyPrice
            Dim price As String = output
            ' The price is extracted exactly like the message and likewise throws if either of its
            ' tags is missing. A price element holding 12.50 leaves price = "12.50".
            index = price.IndexOf("<SpeedyPrice>")
            price = price.Remove(0, index)

            price = price.Replace("<SpeedyPrice>", "")

            index = price.IndexOf("</SpeedyPrice>")
            length = price.Length
            price = price.Remove(index, length - index)

            ' Session keeps the raw text, including "0.00", before the label formatting below.
            Session("DeliveryPrice") = price
            ' A zero price is left off the label; any other price gets the currency suffix.
            If price = "0.00" Then
                price = String.Empty
            Else
                price = price + " лв."
            End If
            ' An "OK" reply shows the strPrice resource text instead. A 12.50 reply therefore
            ' reads as that text, a space, and "12.50" with the suffix.
            If message = "OK" Then
                message = String.Empty
                message = res.GetString("strPrice")
            End If
            lblAlert.Text = message + " " + price

            streamTextReader.Close()
            stream.Close()
            response.Close()
        End If
    End Sub
#End Region
End Class
