/*
 * Tests Mailer.SendMail against a small SMTP server on the loopback address that handles one
 * session. The success test starts the server, sends through it, and checks the envelope, headers
 * and body that the server recorded. The failure test points the mailer at a port that nobody
 * listens on. It expects SendMail to return false and keep the SmtpException in ExceptionInfo.
 * Binding port 0 lets the OS choose a free port, which is then read back from LocalEndpoint.
 */
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using VelvaZo;
using Xunit;

namespace VelvaZo.Tests
{
    public class MailerTests
    {
        // Test helper: a one-message SMTP server on 127.0.0.1 that returns the envelope and data it got.
        private static Task<string> AcceptOneMessage(TcpListener listener)
        {
            // The server runs on another thread so that it can answer while SendMail blocks the
            // test thread.
            return Task.Run(() =>
            {
                var received = new StringBuilder();
                using (var client = listener.AcceptTcpClient())
                using (var stream = client.GetStream())
                using (var reader = new StreamReader(stream, Encoding.ASCII))
                using (var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
                {
                    // The SMTP client waits for this 220 greeting before it sends its first
                    // command.
                    writer.WriteLine("220 localhost SMTP");
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        received.AppendLine(line);
                        // Upper-casing the line lets "data" and "quit" match however the client
                        // spells them.
                        string command = line.ToUpperInvariant();
                        if (command.StartsWith("DATA"))
                        {
                            writer.WriteLine("354 end with .");
                            // Message lines are recorded until the lone "." that ends the data, so
                            // the headers and body can be asserted later.
                            while ((line = reader.ReadLine()) != null && line != ".")
                            {
                                received.AppendLine(line);
                            }
                            writer.WriteLine("250 queued");
                        }
                        else if (command.StartsWith("QUIT"))
                        {
                            writer.WriteLine("221 bye");
                            break;
                        }
                        else
                        {
                            // Every other command, such as EHLO, MAIL FROM or RCPT TO, is accepted
                            // with 250 so that the client moves on.
                            writer.WriteLine("250 OK");
                        }
                    }
                }
                // The listener stops after the first session ends or the connection closes, so it
                // serves only one message.
                listener.Stop();
                return received.ToString();
            });
        }

        private static EmailConfiguration Configuration(int port)
        {
            return new EmailConfiguration
            {
                SmtpHost = "127.0.0.1",
                SmtpPort = port,
                SmtpUser = "shop",
                SmtpPassword = "secret",
                SmtpSender = "shop@example.com",
                Recipients = "anna@example.com,ivan@example.com",
                SmtpSubject = "Order 42",
                Message = "<p>Thank you for your order</p>",
                URL = "http://shop.example.com/Orders",
                IPAddress = "192.0.2.7"
            };
        }

        [Fact]
        public async Task SendMailDeliversTheMessageOverSmtp()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var server = AcceptOneMessage(listener);
            var mailer = new Mailer();

            Assert.True(mailer.SendMail(Configuration(((IPEndPoint)listener.LocalEndpoint).Port), Mailer.MailTextFormat.Html));
            Assert.Null(mailer.ExceptionInfo);
            // If the server has not finished within 10 seconds, WhenAny returns the delay task and
            // the assertion fails instead of hanging at the await below.
            Assert.Same(server, await Task.WhenAny(server, Task.Delay(10000)));
            string received = await server;
            Assert.Contains("MAIL FROM:<shop@example.com>", received);
            Assert.Contains("RCPT TO:<anna@example.com>", received);
            // The comma-separated Recipients string gives one RCPT TO command per address.
            Assert.Contains("RCPT TO:<ivan@example.com>", received);
            Assert.Contains("Subject: Order 42", received);
            Assert.Contains("X-Originating-IP: [192.0.2.7]", received);
            Assert.Contains("X-AntiAbuse: Original URL - http://shop.example.com/Orders", received);
            Assert.Contains("Content-Type: text/html", received);
            Assert.Contains("<p>Thank you for your order</p>", received);
        }

        [Fact]
        public void SendMailReportsAFailedSendInExceptionInfo()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            // Stopping right after binding leaves a port number with no listener, so the
            // connection is refused.
            listener.Stop();
            var mailer = new Mailer();

            // A failed send is reported by the return value, not by an exception thrown to the
            // caller.
            Assert.False(mailer.SendMail(Configuration(port), Mailer.MailTextFormat.Text));
            Assert.IsType<SmtpException>(mailer.ExceptionInfo);
        }
    }
}
