using System;
using System.Net;
using System.Net.Mail;

namespace VelvaZo
{
    /// <summary>
    /// Sends one message per call; failures are not thrown but recorded in ExceptionInfo and
    /// reported as false.
    /// </summary>
    public class Mailer
    {
        public enum MailTextFormat
        {
            Text = 1,
            Html = 2
        }

        /// <summary>
        /// Holds the last failure; a later successful send does not clear it.
        /// </summary>
        public Exception ExceptionInfo { get; set; }

        public bool SendMail(EmailConfiguration _emailConfiguration, MailTextFormat format)
        {
            try
            {
                SmtpClient _smtpClient = new SmtpClient();

                // Recipients may hold several comma-separated addresses, which MailMessage parses
                // into the To list.
                var _mailMessage = new MailMessage(_emailConfiguration.SmtpSender, _emailConfiguration.Recipients);
                _mailMessage.Headers.Add("X-Originating-IP", "[" + _emailConfiguration.IPAddress + "]");
                _mailMessage.Headers.Add("X-AntiAbuse", "Original URL - " + _emailConfiguration.URL);
                var _networkCredential = new NetworkCredential(_emailConfiguration.SmtpUser,
                                                               _emailConfiguration.SmtpPassword);

                _smtpClient.Host = _emailConfiguration.SmtpHost;
                _smtpClient.UseDefaultCredentials = false;
                _smtpClient.Credentials = _networkCredential;
                _smtpClient.Port = _emailConfiguration.SmtpPort;

                _mailMessage.Body = _emailConfiguration.Message;

                // Any format other than Html leaves IsBodyHtml false, so the body goes out as
                // plain text.
                if (format == MailTextFormat.Html)
                {
                    _mailMessage.IsBodyHtml = true;
                }

                _mailMessage.Subject = _emailConfiguration.SmtpSubject;

                _smtpClient.Send(_mailMessage);

                return true;
            }
            catch (Exception exception)
            {
                ExceptionInfo = exception;
                return false;
            }
        }
    }
}
