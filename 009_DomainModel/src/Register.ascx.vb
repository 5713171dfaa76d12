Imports DomainModel
Imports Tools
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class Store_Register
    Inherits PageBase

    ''' <summary>
    ''' Rebuilt in Page_Load on every request, postbacks included; ASP.NET raises Load before
    ''' control events, so the click handlers below always see an instance created for the current
    ''' request.
    ''' </summary>
    Private customer As ECommerceCustomer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A CustomerID above zero after construction is what switches the page into profile-update
        ' mode below, so construction must already reflect the signed-in user, if any.
        customer = New ECommerceCustomer(True, m_usrData.userDatabase)

        If Not (IsPostBack) Then
            ' Item values are the UserType numbers as text, which is why SelectedValue is compared
            ' with UserType members numerically elsewhere and why the update branch assigns
            ' CStr(CInt(...)).
            rblUserType.Items.Add(New ListItem(m_locator.GetString("strUserTypeCompany"), UserType.Company))
            rblUserType.Items.Add(New ListItem(m_locator.GetString("strUserTypePerson"), UserType.Person))
            ' Company is the default choice for a new registration; an existing customer's type
            ' overrides it further down.
            rblUserType.Items(0).Selected = True
            'Prepopulate the Register form if the user is already registered and wants to update his registration
            If customer.CustomerID > 0 Then
                ' A UserType that is neither Company nor Person fills no fields and leaves both
                ' panels as they are.
                Select Case customer.UserType
                    Case UserType.Company
                        pnlCompanyForm.Visible = True
                        pnlPersonForm.Visible = False
                        tbCompanyName.Text = customer.CustomerName
                        tbCompanyAdress.Text = customer.Address
                        tbCompanyPostCode.Text = customer.PostCode
                        tbCompanyEmail.Text = customer.Email
                        tbCompanyPhone.Text = customer.Phone
                        tbVatNumber.Text = customer.VatNumber
                        tbBulstat.Text = customer.Bulstat
                        tbMOL.Text = customer.MOL
                        tbCompanyUsername.Text = customer.Username
                        ' Both password boxes start blank on purpose; btnSave_Click reads an empty
                        ' password as "keep the stored one".
                        tbCompanyPassword.Attributes.Add("value", String.Empty)
                        tbCompanyConfirmPassword.Attributes.Add("value", String.Empty)
                    Case UserType.Person
                        pnlCompanyForm.Visible = False
                        pnlPersonForm.Visible = True
                        tbNames.Text = customer.CustomerName
                        tbAddress.Text = customer.Address
                        tbPostCode.Text = customer.PostCode
                        tbEmail.Text = customer.Email
                        tbPhone.Text = customer.Phone
                        tbUsername.Text = customer.Username
                        tbPassword.Attributes.Add("value", String.Empty)
                        tbConfirmPassword.Attributes.Add("value", String.Empty)
                End Select
                ' Matches an item created above because both use the numeric text of the enum.
                rblUserType.SelectedValue = CStr(CInt(customer.UserType))
                ' Locked so the account type cannot change during an update; btnSave_Click picks
                ' the Person or Company field set from this selection.
                rblUserType.Enabled = False
                btnSave.Visible = True 'Save changes
                btnRegister.Visible = False 'Register
                'An empty password keeps the stored one
                rfvCompanyPassword.Enabled = False
                rfvPassword.Enabled = False
                lblRegisterFormTitle.Text = Resources.Dictionary.strUserProfileUpdateTitle
                ' Username and email rows are hidden for updates; btnSave_Click reloads the
                ' customer with customer.Username rather than any username box.
                trUsername.Visible = False
                trEmail.Visible = False
                trCompanyUsername.Visible = False
                trCompanyEmail.Visible = False
                ' The captcha is checked only in btnRegister_Click, and that button is hidden in
                ' update mode.
                ctrlCaptcha.Visible = False
            Else
                lblRegisterFormTitle.Text = Resources.Dictionary.strRegister
            End If
            DataBind()
        End If
    End Sub

    ''' <summary>
    ''' SelectedValue is the numeric text from Page_Load and is compared numerically with the enum;
    ''' any other value leaves both panels unchanged.
    ''' </summary>
    Protected Sub rblUserType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rblUserType.SelectedIndexChanged
        Dim list As RadioButtonList = CType(sender, RadioButtonList)
        Select Case list.SelectedValue
            Case UserType.Person
                pnlPersonForm.Visible = True
                pnlCompanyForm.Visible = False
            Case UserType.Company
                pnlCompanyForm.Visible = True
                pnlPersonForm.Visible = False
        End Select
    End Sub

    Protected Sub btnRegister_Click() Handles btnRegister.Click
        Dim lResult As Boolean = False
        ' Twelve slots, indexes 0 to 11: name, address, post code, phone, email, VAT number,
        ' Bulstat, MOL, user type, the constant 1, username, password. CreateCustomer depends on
        ' this order.
        Dim params(11) As Object
        Dim lUsername As String
        Dim lEmail As String

        'CheckCaptcha
        If ctrlCaptcha.IsValid Then
            'Check for duplicates
            If CDbl(rblUserType.SelectedValue) = UserType.Person Then
                lUsername = tbUsername.Text
                lEmail = tbEmail.Text
            Else
                lUsername = tbCompanyUsername.Text
                lEmail = tbCompanyEmail.Text
            End If

            ' A False result means the value is already taken. Username is checked before email,
            ' so at most one alert is shown and nothing is created.
            If Not customer.CheckForDuplicateUsername(lUsername) Then
                myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
                myMsgDlg.Text = Resources.Dictionary.strAlertUsernameIsUsed
            ElseIf Not customer.CheckForDuplicateEmail(lEmail) Then
                myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
                myMsgDlg.Text = Resources.Dictionary.strAlertEmailIsUsed
            Else
                'Try to register the user
                Try
                    ' If neither case matches, lResult stays False and the failure message is
                    ' shown.
                    Select Case rblUserType.SelectedValue
                        Case UserType.Person
                            params(0) = tbNames.Text
                            params(1) = tbAddress.Text
                            params(2) = tbPostCode.Text
                            params(3) = tbPhone.Text
                            params(4) = tbEmail.Text
                            ' A person has no VAT number, Bulstat or MOL, so these slots carry
                            ' DBNull instead of empty strings.
                            params(5) = DBNull.Value
                            params(6) = DBNull.Value
                            params(7) = DBNull.Value
                            params(8) = CInt(UserType.Person)
                            params(9) = 1
                            params(10) = tbUsername.Text
                            params(11) = tbPassword.Text

                            lResult = customer.CreateCustomer(params)
                            ' Reloads the new customer from the submitted credentials. If
                            ' CreateCustomer throws, this line is skipped and lResult stays False.
                            ' If only Load throws, lResult is already True and the success path
                            ' still runs.
                            customer.Load(tbUsername.Text, tbPassword.Text)

                        Case UserType.Company
                            params(0) = tbCompanyName.Text
                            params(1) = tbCompanyAdress.Text
                            params(2) = tbCompanyPostCode.Text
                            params(3) = tbCompanyPhone.Text
                            params(4) = tbCompanyEmail.Text
                            params(5) = tbVatNumber.Text
                            params(6) = tbBulstat.Text
                            params(7) = tbMOL.Text
                            params(8) = CInt(UserType.Company)
                            params(9) = 1
                            params(10) = tbCompanyUsername.Text
                            params(11) = tbCompanyPassword.Text
                            lResult = customer.CreateCustomer(params)
                            customer.Load(tbCompanyUsername.Text, tbCompanyPassword.Text)
                    End Select
                Catch ex As Exception
                    ' The exception is logged and swallowed; the outcome rests only on lResult.
                    ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
                End Try
                If lResult Then
                    ' Runs only after a successful create, so a failed attempt never stores
                    ' customer state.
                    customer.SaveState()

                    'Notify the admin
                    Dim mailer As Mailer = New Mailer()
                    Dim config As EmailConfiguration
                    config = New EmailConfiguration
                    With config
                        .SmtpHost = m_configuration.SmtpHost
                        .SmtpPort = m_configuration.SmtpPort
                        .SmtpUser = m_configuration.SmtpUser
                        .SmtpPassword = m_configuration.SmtpPassword
                        .SmtpSender = m_configuration.SmtpSender
                        .SmtpSubject = Resources.Dictionary.strRegister
                        ' The admin addresses come from configuration, not from the form.
                        .Recipients = m_configuration.MailsList
                        Select Case rblUserType.SelectedValue
                            Case UserType.Person
                                ' The person template gets seven arguments, {0} to {6}, and the
                                ' company template below gets ten, {0} to {9}. The last argument
                                ' is always the fixed mask, so the password never appears in the
                                ' email.
                                .Message = String.Format(Resources.Dictionary.strAlertNewUserRegEmailMessagePerson, _
                                                         tbNames.Text, _
                                                         tbAddress.Text, _
                                                         tbPostCode.Text, _
                                                         tbPhone.Text, _
                                                         tbEmail.Text, _
                                                         tbUsername.Text, _
                                                         "********")
                            Case UserType.Company
                                .Message = String.Format(Resources.Dictionary.strAlertNewUserRegEmailMessageCompany, _
                                                         tbCompanyName.Text, _
                                                         tbCompanyAdress.Text, _
                                                         tbCompanyPostCode.Text, _
                                                         tbCompanyPhone.Text, _
                                                         tbCompanyEmail.Text, _
                                                         tbVatNumber.Text, _
                                                         tbBulstat.Text, _
                                                         tbMOL.Text, _
                                                         tbCompanyUsername.Text, _
                                                         "********")
                        End Select
                    End With
                    ' This call sits outside the Try, so a mail failure is not caught here. The
                    ' redirect after it passes False, so the response is not ended and the page
                    ' lifecycle continues.
                    mailer.SendAdminEmail(config)
                    'Redirect
                    Response.Redirect("~/Store/Default.aspx", False)
                Else
                    'Failure
                    myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
                    myMsgDlg.Text = m_locator.GetString("strAlertRegistrationFailed")
                End If
            End If
        Else
            ' Captcha errors go to their own message box, and no duplicate check or create is
            ' attempted.
            ctrlCaptchaMessageBox.Text = ctrlCaptcha.ErrorMessage
            ctrlCaptchaMessageBox.Mode = Controls_MessageBox.MessageMode.Alert
        End If
    End Sub

    Protected Sub btnSave_Click() Handles btnSave.Click
        Dim lResult As Boolean = False
        Try
            ' Nine slots, indexes 0 to 8: the same first eight fields as in registration, then the
            ' effective password. There is no user type or username, because the existing customer
            ' identifies the record.
            Dim params(8) As Object
            Select Case rblUserType.SelectedValue
                Case UserType.Person
                    params(0) = tbNames.Text
                    params(1) = tbAddress.Text
                    params(2) = tbPostCode.Text
                    params(3) = tbPhone.Text
                    params(4) = tbEmail.Text
                    params(5) = DBNull.Value
                    params(6) = DBNull.Value
                    params(7) = DBNull.Value
                    ' Example: a blank box sends customer.Password, the stored value, while "abc"
                    ' replaces it. Either way params(8) is then the password used to reload.
                    params(8) = If(tbPassword.Text.Length = 0, customer.Password, tbPassword.Text)

                    lResult = customer.UpdateCustomerProfile(params)
                    ' Reloads with the unchanged username and the effective password so the
                    ' in-memory customer matches what was just saved.
                    customer.Load(customer.Username, CStr(params(8)))

                Case UserType.Company
                    params(0) = tbCompanyName.Text
                    params(1) = tbCompanyAdress.Text
                    params(2) = tbCompanyPostCode.Text
                    params(3) = tbCompanyPhone.Text
                    params(4) = tbCompanyEmail.Text
                    params(5) = tbVatNumber.Text
                    params(6) = tbBulstat.Text
                    params(7) = tbMOL.Text
                    params(8) = If(tbCompanyPassword.Text.Length = 0, customer.Password, tbCompanyPassword.Text)

                    lResult = customer.UpdateCustomerProfile(params)
                    customer.Load(customer.Username, CStr(params(8)))
            End Select
            ' Runs whenever no exception occurred, even if UpdateCustomerProfile returned False.
            customer.SaveState()
        Catch ex As Exception
            ErrorReport.LogErrorEx(ex, Page.Request.PhysicalPath)
            ' Forces failure even when the update itself succeeded and only the reload or the save
            ' threw.
            lResult = False
        End Try
        If lResult Then
            'Success
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Message
            myMsgDlg.Text = m_locator.GetString("strAlertUserProfileUpdateSuccessful")
        Else
            'Failure
            myMsgDlg.Mode = Controls_MessageBox.MessageMode.Alert
            myMsgDlg.Text = m_locator.GetString("strAlertUserProfileUpdateFailed")
        End If
    End Sub

    Protected Sub btnCancel_Click() Handles btnCancel.Click
        ' A relative redirect with the setdefaults=1 query. Nothing on this page is saved, and the
        ' response is not ended.
        Response.Redirect("Default.aspx?setdefaults=1", False)
    End Sub

End Class
