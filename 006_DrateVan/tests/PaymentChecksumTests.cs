/*
 * Tests the signing of outgoing ePay and Interkassa payment forms and the checks on their incoming
 * notices. Configuration supplies fixed keys and URLs, and Payments wraps it with one order in
 * list repositories. Notify builds a notice handler without its constructor and injects the
 * payment service into a private field. It then feeds a form body through a real HttpRequest and
 * returns the response status. Expected signatures are recomputed here with HMACSHA1 and MD5, so a
 * change to either algorithm or to the field order fails a test.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using DrateVan.Infrastructure;
using DrateVan.Infrastructure.Services;
using DrateVan.Infrastructure.Services.Payments;
using DrateVan.Models.Configuration;
using DrateVan.Models.Payments;
using Xunit;

namespace DrateVan.Tests
{
    /// <summary>In one collection with OrdersServiceTests, as both set the shared log file.</summary>
    [Collection("ErrorReport")]
    public class PaymentChecksumTests
    {
        private static StorePaymentsConfiguration Configuration()
        {
            return new StorePaymentsConfiguration
            {
                EPaySubmitUrl = "http://127.0.0.1/epay",
                EPayOkURL = "http://127.0.0.1/ok",
                EPayCancelURL = "http://127.0.0.1/cancel",
                EPaySubmitDataFormat = "MIN={0}|INVOICE={1}|AMOUNT={2}|EXP_TIME={3}|DESCR={4}|ENCODING=utf-8",
                EPayMIN = "D123456789",
                EPaySecretKey = "EPAYSECRET",
                InkterkassaID = "KASSA1",
                InterkassaSuccessUrl = "http://127.0.0.1/ok",
                InterkassaErrorUrl = "http://127.0.0.1/fail",
                InterkassaSecretKey = "IKSECRET"
            };
        }

        /// <summary>The payment service over the configuration above and one open order of 150 RUB, invoice 42.</summary>
        private static PaymentsService Payments(StorePaymentDetails order)
        {
            var configurations = new ListRepository<StorePaymentsConfiguration>();
            configurations.Rows.Add(Configuration());
            var details = new ListRepository<StorePaymentDetails>();
            details.Rows.Add(order);
            return new PaymentsService(configurations, details);
        }

        /// <summary>Posts a form to a payment service handler as the site would; gives the response status.</summary>
        private static int Notify<T>(PaymentsService payments, string form) where T : IHttpHandler
        {
            // Each call gets its own log file, deleted once the handler has run.
            ErrorReport.LogFilePath = Path.GetTempFileName();
            // GetUninitializedObject skips the handler's constructor, so no field is set except
            // the one assigned next.
            var handler = (T)FormatterServices.GetUninitializedObject(typeof(T));
            // The field name must match the handler's private field; if it does not, GetField
            // returns null and the test throws.
            typeof(T).GetField("paymentsService", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(handler, payments);
            var request = new HttpRequest("", "http://127.0.0.1/Infrastructure/Services/" + typeof(T).Name + ".ashx", "")
            {
                ContentEncoding = Encoding.UTF8,
                ContentType = "application/x-www-form-urlencoded"
            };
            var body = Encoding.UTF8.GetBytes(form);
            // HttpRequest offers no setter for the body, so its private input stream field is set
            // to a stream over the form bytes.
            typeof(HttpRequest).GetField("input_stream", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(request, new MemoryStream(body, 0, body.Length, false, true));
            var response = new HttpResponse(new StringWriter());
            handler.ProcessRequest(new HttpContext(request, response));
            File.Delete(ErrorReport.LogFilePath);
            return response.StatusCode;
        }

        /// <summary>A signed Interkassa notice of a successful payment of the amount given for invoice 42.</summary>
        private static string InterkassaNotice(string amount)
        {
            // The signed text is the field values in the order of their names, then the secret
            // key, e.g. "100.00:KASSA1:RUB:success:42:IKSECRET".
            var sign = Convert.ToBase64String(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(amount + ":KASSA1:RUB:success:42:IKSECRET")));
            // The Base64 signature is URL-escaped because it can contain "+", "/" and "=".
            return "ik_am=" + amount + "&ik_co_id=KASSA1&ik_cur=RUB&ik_inv_st=success&ik_pm_no=42&ik_sign=" + Uri.EscapeDataString(sign);
        }

        [Fact]
        public void AnInterkassaNoticeForLessThanTheTotalOrForAPaidOrderLeavesTheOrderAsItIs()
        {
            var order = new StorePaymentDetails { ProformaInvoiceNumber = 42, Total = 150m, Currency = "RUB", Status = (byte)PaymentStatus.Open };
            var payments = Payments(order);

            // A notice for 100.00 against a total of 150 is refused with status 400, and the order
            // stays open.
            Assert.Equal(400, Notify<InterkassaPaymentService>(payments, InterkassaNotice("100.00")));
            Assert.Equal((byte)PaymentStatus.Open, order.Status);

            order.Status = (byte)PaymentStatus.Paid;
            order.PaymentProcessorResponseData = "First notice";
            // A correctly signed full payment for an order already paid is refused too, and the
            // stored response data is not overwritten.
            Assert.Equal(400, Notify<InterkassaPaymentService>(payments, InterkassaNotice("150.00")));
            Assert.Equal("First notice", order.PaymentProcessorResponseData);
        }

        [Fact]
        public void AnEpayNoticeIsCheckedWithTheConfiguredKeyWhateverPaymentWasBuiltBefore()
        {
            var order = new StorePaymentDetails { ProformaInvoiceNumber = 42, Total = 12.5m, Currency = "BGN", Status = (byte)PaymentStatus.Open };
            var payments = Payments(order);
            // The key changed after the service was built is the one the notice must be checked
            // with.
            payments.PaymentConfiguration.EPaySecretKey = "NEWSECRET";
            // The notice data is colon-separated fields on a line, Base64-encoded; the checksum is
            // HMAC-SHA1 of the encoded text.
            var encoded = Convert.ToBase64String(Encoding.UTF8.GetBytes("INVOICE=42:STATUS=PAID:PAY_TIME=20240101120000:STAN=123456:BCODE=AB12\n"));
            string checksum;
            using (var mac = new HMACSHA1(Encoding.UTF8.GetBytes("NEWSECRET")))
            {
                // "X2" per byte gives 40 upper-case hex characters for the 20-byte HMAC.
                checksum = string.Concat(mac.ComputeHash(Encoding.UTF8.GetBytes(encoded)).Select(b => b.ToString("X2")));
            }

            // The response status is not checked here, only the effect on the order.
            Notify<EPayPaymentService>(payments, "encoded=" + Uri.EscapeDataString(encoded) + "&checksum=" + checksum);

            Assert.Equal((byte)PaymentStatus.Paid, order.Status);
        }

        [Fact]
        public void EpayFormDataIsSignedWithHmacSha1OfTheSecretKey()
        {
            var payment = new EpayPayment(Configuration(), 42, 12.5m, 12.5m, "BGN", "Order No 7", 0m, false);

            var data = Encoding.UTF8.GetString(Convert.FromBase64String(payment.Encoded));
            // The amount is written with two decimals, so 12.5 becomes 12.50.
            Assert.StartsWith("MIN=D123456789\nINVOICE=42\nAMOUNT=12.50\n", data);

            string expected;
            using (var mac = new HMACSHA1(Encoding.UTF8.GetBytes("EPAYSECRET")))
            {
                expected = string.Concat(mac.ComputeHash(Encoding.UTF8.GetBytes(payment.Encoded)).Select(b => b.ToString("X2")));
            }
            Assert.Equal(expected, payment.CheckSum);
            // The ePay callback compares the posted checksum, upper-cased, with this one.
            Assert.Equal(expected, EpayPayment.GetCheckSum(payment.Encoded, "EPAYSECRET"));
            // One extra character in the data gives a different checksum.
            Assert.NotEqual(expected, EpayPayment.GetCheckSum(payment.Encoded + "x", "EPAYSECRET"));
            Assert.Equal(PaymentStatus.Paid, EpayPayment.ConvertInvoiceStatus("PAID"));
            // Status matching is case-sensitive: "paid" maps to Other.
            Assert.Equal(PaymentStatus.Other, EpayPayment.ConvertInvoiceStatus("paid"));
        }

        [Fact]
        public void InterkassaSignatureIsMd5OfTheSortedFieldsAndTheSecretKey()
        {
            // A bg-BG request signs the amount the form posts (the details' JSON text), not "2049,87".
            var culture = CultureInfo.CurrentCulture;
            // The culture is switched only while the payment and its signature are built, and
            // restored before any assertion can fail and leave it set.
            CultureInfo.CurrentCulture = new CultureInfo("bg-BG");
            var payment = new InterkassaPayment(Configuration(), 42, 2049.87m, 2049.87m, "RUB", "Order No 7", 0m, false, "http://127.0.0.1:8061");
            var signature = payment.Signature;
            CultureInfo.CurrentCulture = culture;

            // The interaction URL is the site address given, plus the handler's path.
            Assert.Equal("http://127.0.0.1:8061/Infrastructure/Services/InterkassaPaymentService.ashx", payment.InterractionUrl);
            // ik_am, ik_co_id, ik_cur, ik_desc, ik_fal_m, ik_fal_u, ik_ia_u, ik_pm_no, ik_suc_m, ik_suc_u.
            var source = string.Join(":", "2049.87", "KASSA1", "RUB", "Order No 7", "get", "http://127.0.0.1/fail",
                payment.InterractionUrl, "42", "get", "http://127.0.0.1/ok") + ":IKSECRET";
            // The expected signature is MD5 over the UTF-8 source, Base64-encoded.
            var expected = Convert.ToBase64String(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(source)));
            Assert.Equal(expected, signature);
        }
    }
}
