/*
 * Checks that a system mail sent by CustomMailer reaches the configured administrators and the
 * customer, using a small SMTP server run inside the test on a free loopback port. The listener is
 * created first so its port can go into SmtpPort. Serving starts without being awaited, then the
 * mail is sent. The test waits for the server task before reading the recipients and message text
 * it recorded. A listener serves a single connection and then stops.
 */
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using DrateVan.Infrastructure;
using DrateVan.Models.Configuration;
using Xunit;

namespace DrateVan.Tests
{
    public class CustomMailerTests
    {
        /// <summary>Takes one message over SMTP and keeps its recipients and text.</summary>
        private sealed class SmtpListener
        {
            /// <summary>
            /// Port 0 lets the operating system pick a free port, and the constructor reads the
            /// chosen one back after Start.
            /// </summary>
            private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            public readonly List<string> Recipients = new List<string>();
            public string Data = "";

            public int Port { get; }

            public SmtpListener()
            {
                listener.Start();
                Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            }

            /// <summary>
            /// Each command gets a fixed success reply, so a client speaking plain SMTP without TLS
            /// or authentication gets through; commands not listed also get 250.
            /// </summary>
            public async Task ServeOneAsync()
            {
                using (var client = await listener.AcceptTcpClientAsync())
                using (var stream = client.GetStream())
                using (var reader = new StreamReader(stream, Encoding.ASCII))
                using (var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
                {
                    writer.WriteLine("220 localhost test");
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        var command = line.ToUpperInvariant();
                        // Commands are matched upper-cased, but the RCPT address is cut from the
                        // original line: "RCPT TO:" is eight characters, so "RCPT TO:<a@b>" yields
                        // "<a@b>" and then "a@b" once the brackets are trimmed.
                        if (command.StartsWith("EHLO") || command.StartsWith("HELO")) writer.WriteLine("250 localhost");
                        else if (command.StartsWith("MAIL FROM")) writer.WriteLine("250 OK");
                        else if (command.StartsWith("RCPT TO")) { Recipients.Add(line.Substring(8).Trim().Trim('<', '>')); writer.WriteLine("250 OK"); }
                        else if (command == "DATA")
                        {
                            writer.WriteLine("354 go on");
                            // The body is read up to the lone "." line that ends SMTP data, and
                            // that terminator is not kept.
                            var data = new StringBuilder();
                            while ((line = reader.ReadLine()) != null && line != ".") data.AppendLine(line);
                            Data = data.ToString();
                            writer.WriteLine("250 queued");
                        }
                        else if (command == "QUIT") { writer.WriteLine("221 bye"); break; }
                        else writer.WriteLine("250 OK");
                    }
                }
                // Stopping after the one session frees the port; the listener is not restarted, so
                // an instance serves one mail.
                listener.Stop();
            }
        }

        [Fact]
        public void ASystemMailGoesToTheAdministratorsAndTheCustomer()
        {
            var smtp = new SmtpListener();
            // The task is started but not awaited, so the listener is already accepting when
            // SendMail connects.
            var served = smtp.ServeOneAsync();
            var conf = new StoreConfiguration
            {
                SmtpHost = "127.0.0.1",
                SmtpPort = smtp.Port,
                SmtpSender = "shop@example.com",
                SmtpSubject = "Shop",
                SmtpAdminEmailsList = "admin1@example.com, admin2@example.com"
            };

            var mailer = new CustomMailer();
            var mail = mailer.Init(conf, "Order details", "<p>Order No 7</p>", "customer@example.com", true);

            Assert.True(mailer.SendMail(mail), mailer.ExceptionInfo?.ToString());
            // Waits up to ten seconds for QUIT to end the session, so the recipients and data
            // checked below are complete.
            Assert.True(served.Wait(10000));
            // The two administrators come from the comma-separated SmtpAdminEmailsList, trimmed
            // and in order, followed by the customer, because the last Init argument was true.
            Assert.Equal(new[] { "admin1@example.com", "admin2@example.com", "customer@example.com" }, smtp.Recipients);
            Assert.Contains("Subject: Shop - Order details", smtp.Data);
            Assert.Contains("text/html", smtp.Data);
            // With that flag false, the customer is the only recipient.
            Assert.Equal("customer@example.com", new CustomMailer().Init(conf, "Password reset", "x", "customer@example.com", false).Recipients);
        }
    }
}
