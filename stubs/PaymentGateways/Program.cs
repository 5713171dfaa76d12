// Stand-in for the payment services of 006_DrateVan's checkout: ePay.bg (the form at
// EPaySubmitUrl), PayPal (the form at PaypalSubmitUrl and its "_notify-synch" check of a
// transaction) and Interkassa (its payment form). Billing cannot be had here, so nothing is ever
// paid: the forms answer with an "unpaid" page that leads back to the shop's cancel/error address,
// and PayPal's check answers FAIL. Point the store's payment settings at
// http://127.0.0.1:8065/epay, /paypal and /interkassa.
using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace PaymentGateways
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            var port = args.Length > 0 ? int.Parse(args[0]) : 8065;
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Payment gateways stand-in at http://127.0.0.1:" + port + "/ (every payment unpaid)");
            while (listener.IsListening)
            {
                var context = listener.GetContext();
                try
                {
                    Answer(context);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex);
                    context.Response.StatusCode = 500;
                }
                finally
                {
                    context.Response.Close();
                }
            }
            return 0;
        }

        private static NameValueCollection Fields(HttpListenerRequest request)
        {
            var fields = HttpUtility.ParseQueryString(request.Url.Query);
            if (request.HasEntityBody)
            {
                using (var reader = new StreamReader(request.InputStream, request.ContentEncoding))
                {
                    fields.Add(HttpUtility.ParseQueryString(reader.ReadToEnd()));
                }
            }
            return fields;
        }

        private static void Answer(HttpListenerContext context)
        {
            var fields = Fields(context.Request);
            var path = context.Request.Url.AbsolutePath.TrimEnd('/').ToLowerInvariant();
            Console.WriteLine(context.Request.HttpMethod + " " + path + " " + fields);

            if (path.StartsWith("/paypal") && fields["cmd"] == "_notify-synch")
            {
                // The transaction check of PayPal's payment data transfer: not a paid transaction.
                Write(context, "text/plain", "FAIL\n");
                return;
            }

            string back;
            if (path.StartsWith("/epay"))
            {
                back = fields["URL_CANCEL"];
            }
            else if (path.StartsWith("/paypal"))
            {
                back = fields["cancel_return"];
            }
            else if (path.StartsWith("/interkassa"))
            {
                back = fields["ik_fal_u"];
            }
            else
            {
                context.Response.StatusCode = 404;
                return;
            }

            var html = new StringBuilder("<html><body><h2>The payment was not made.</h2><p>No payment service runs on this host.</p>");
            if (!string.IsNullOrEmpty(back))
            {
                html.Append("<p><a href=\"" + HttpUtility.HtmlAttributeEncode(back) + "\">Back to the shop</a></p>");
            }
            Write(context, "text/html", html.Append("</body></html>").ToString());
        }

        private static void Write(HttpListenerContext context, string contentType, string text)
        {
            var bytes = Encoding.UTF8.GetBytes(text);
            context.Response.ContentType = contentType + "; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }
    }
}
