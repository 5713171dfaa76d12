using System.Collections.Generic;
using System.Linq;
using System.Web;
using DrateVan.Models.Configuration;
using VelvaZo;

namespace DrateVan.Infrastructure
{
    /// <summary>
    /// The store's mails over 005's Mailer: Init fills the SMTP settings of the store
    /// configuration; SendMail without a format sends HTML, as the templates are.
    /// </summary>
    public class CustomMailer : Mailer
    {
        /// <summary>
        /// A system mail (systemSend) goes to the shop's administrators (SmtpAdminEmailsList) and to
        /// the address given in attachment, if any; otherwise only to that address.
        /// </summary>
        public EmailConfiguration Init(StoreConfiguration conf, string title, string message, string attachment, bool systemSend)
        {
            var recipients = new List<string>();
            if (systemSend && !string.IsNullOrEmpty(conf.SmtpAdminEmailsList))
            {
                recipients.AddRange(conf.SmtpAdminEmailsList.Split(',', ';').Select(x => x.Trim()).Where(x => x.Length > 0));
            }
            if (!string.IsNullOrEmpty(attachment))
            {
                recipients.Add(attachment.Trim());
            }

            var configuration = new EmailConfiguration
            {
                SmtpHost = conf.SmtpHost,
                SmtpPort = conf.SmtpPort,
                SmtpUser = conf.SmtpUser,
                SmtpPassword = conf.SmtpPassword,
                SmtpSender = conf.SmtpSender,
                SmtpSubject = string.IsNullOrEmpty(conf.SmtpSubject) ? title : conf.SmtpSubject + " - " + title,
                Recipients = string.Join(",", recipients),
                Message = message
            };

            var context = HttpContext.Current;
            if (context != null)
            {
                configuration.URL = context.Request.Url.ToString();
                configuration.IPAddress = context.Request.UserHostAddress;
            }
            return configuration;
        }

        public bool SendMail(EmailConfiguration configuration)
        {
            return SendMail(configuration, MailTextFormat.Html);
        }
    }
}
