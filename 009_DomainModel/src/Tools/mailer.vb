Imports Telbebex.Common

Namespace Tools
Public Class Mailer
    ''' <summary>
    ''' Recipients is split on commas, and one mail is sent per address by overwriting the
    ''' configuration's Recipients. The result is True only if every send succeeded. SendMail is
    ''' evaluated first, so a failure does not stop the remaining recipients.
    ''' </summary>
    Public Function SendAdminEmail(ByVal _emailConfiguration As EmailConfiguration) As Boolean

        Dim recipients As String() = _
         _emailConfiguration.Recipients.Split(","c)

        SendAdminEmail = True
        For i = 0 To recipients.Length - 1
            _emailConfiguration.Recipients = recipients(i)
            SendAdminEmail = SendMail(_emailConfiguration) And SendAdminEmail
        Next

    End Function

    Public Function SendCustomerEmail(ByVal _emailConfiguration As EmailConfiguration) As Boolean

        ' The whole Recipients string is passed to SendMail unchanged, with no splitting.
        SendCustomerEmail = SendMail(_emailConfiguration)

    End Function

    ''' <summary>
    ''' Any exception is logged and turned into False. The Using block disposes the SMTP client on
    ''' both paths.
    ''' </summary>
    Private Function SendMail(ByVal _emailConfiguration As EmailConfiguration) As Boolean
        Using smtp_client As New Net.Mail.SmtpClient
        Try
            Dim SMTPUserInfo As New _
             System.Net.NetworkCredential(_emailConfiguration.SmtpUser, _emailConfiguration.SmtpPassword)

            smtp_client.Host = _emailConfiguration.SmtpHost
            ' Default credentials are turned off so that the configured user and password are the
            ' ones sent.
            smtp_client.UseDefaultCredentials = False
            smtp_client.Credentials = SMTPUserInfo
            smtp_client.Port = _emailConfiguration.SmtpPort
            smtp_client.Send(_emailConfiguration.SmtpSender, _emailConfiguration.Recipients, _
             _emailConfiguration.SmtpSubject, _emailConfiguration.Message)
            Return True
        Catch ex As System.Exception
            SendMail = False
            ErrorReport.LogErrorEx(ex, "mailer:SendMail")
        End Try
        End Using
    End Function
End Class
End Namespace
