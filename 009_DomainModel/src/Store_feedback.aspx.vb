' Contact page that mails a visitor's name, phone, email and message to the configured admin list.
' On Send, the handler shows the message box and then either reports demo mode and stops, or, if
' the captcha passes, copies the SMTP settings from m_configuration and builds the body from the
' text boxes. It then sends through Tools.Mailer, whose Boolean result chooses between a success
' message and an alert.
#Region " Imports Directive "
Imports System.Configuration
#End Region

Public Class Store_feedback
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Controls"

    Protected WithEvents MasterHeadTag As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents msgBox As Controls_MessageBox
    Protected WithEvents lblName As System.Web.UI.WebControls.Label
    Protected WithEvents tbName As System.Web.UI.WebControls.TextBox
    Protected WithEvents reqtbName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblEmail As System.Web.UI.WebControls.Label
    Protected WithEvents tbEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents reqtbEmail As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblPhone As System.Web.UI.WebControls.Label
    Protected WithEvents tbPhone As System.Web.UI.WebControls.TextBox
    Protected WithEvents reqPhone As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblDescription As System.Web.UI.WebControls.Label
    Protected WithEvents tbMessage As System.Web.UI.WebControls.TextBox
    Protected WithEvents reqtbMessage As System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents ctrlCaptcha As Controls_Captcha
    Protected WithEvents btnSend As Controls_Button
    Protected WithEvents maintable As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
#End Region

#Region "Profiling Information"

    Protected ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

#Region "Page Properties"
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance(), ASP.global_asax)
        End Get
    End Property

#End Region

#End Region

    ''' <summary>
    ''' The handler has no parameters; Visual Basic's relaxed delegate conversion lets it handle
    ''' Click without sender and event arguments.
    ''' </summary>
    Protected Sub btnSend_Click() Handles btnSend.Click
        ' Made visible first so the text set by any branch is shown. If the captcha fails, no text
        ' is set here and the box keeps whatever it already held.
        msgBox.Visible = True
        ' The Demo key must exist, since ToString is called on it directly. Only the exact value
        ' "1" selects demo mode, in which nothing is mailed.
        If ConfigurationManager.AppSettings.Item("Demo").ToString() = "1" Then
            msgBox.Text = Resources.Dictionary.strAlertDemo
            Exit Sub
        End If
        If ctrlCaptcha.IsValid Then
            Dim msg As Tools.EmailConfiguration
            msg.SmtpHost = m_configuration.SmtpHost
            msg.SmtpPort = m_configuration.SmtpPort
            msg.SmtpUser = m_configuration.SmtpUser
            msg.SmtpPassword = m_configuration.SmtpPassword
            msg.SmtpSender = m_configuration.SmtpSender
            msg.SmtpSubject = m_configuration.SmtpSubject
            msg.Recipients = m_configuration.MailsList

            ' The body has two blank lines, then one labelled line each for name, telephone and
            ' email, then two more blank lines, then the message. For example, "Name: Ann" appears
            ' on its own line.
            msg.Message = vbCrLf & vbCrLf & Resources.Dictionary.Name & ": " & tbName.Text & vbCrLf & Resources.Dictionary.Telephone & ": " & tbPhone.Text & vbCrLf & Resources.Dictionary.Email & ": " & tbEmail.Text & vbCrLf & vbCrLf & vbCrLf & tbMessage.Text

            Dim mailer As New Tools.Mailer

            ' True shows the sent text in Message mode; False shows the failure text in Alert
            ' mode.
            If mailer.SendAdminEmail(msg) Then
                msgBox.Mode = Controls_MessageBox.MessageMode.Message
                msgBox.Text = Resources.Dictionary.strMessageSent
            Else
                msgBox.Mode = Controls_MessageBox.MessageMode.Alert
                msgBox.Text = Resources.Dictionary.strMessageFailed
            End If
        End If

    End Sub
End Class
