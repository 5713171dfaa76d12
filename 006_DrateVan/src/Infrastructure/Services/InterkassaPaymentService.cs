/*
 * HTTP handler for Interkassa payment notifications that accepts a payment only when every check
 * passes. The checkout ID must match configuration, the currency must be RUB and the invoice
 * status must be success. The MD5 signature over the posted form must match. The order must be
 * unpaid, and the paid amount must cover its total converted to RUB. All checks run and each
 * failure is logged before a passing payment is saved as Paid. Success answers 200 with an empty
 * body and sends a notification email; any failure or exception answers 400 "Bad request!".
 */
using DrateVan.Infrastructure.Services.Payments;
using DrateVan.Models.Configuration;
using DrateVan.Models.Payments;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Web;
using System.Security.Cryptography;
using System.Text;

namespace DrateVan.Infrastructure.Services
{
    public class InterkassaPaymentService : IHttpHandler
    {
        private PaymentsService paymentsService = (PaymentsService)NinjectCommonFactory.GetInstance(typeof(PaymentsService));

        public void ProcessRequest(HttpContext context)
        {
            long paymentId = 0;
            // Starts true and is only ever cleared, so one failed check rejects the payment while
            // later checks still log their own failures.
            bool success = true;

            try
            {
                // Verify RequestID.
                if (context.Request["ik_co_id"] != paymentsService.PaymentConfiguration.InkterkassaID)
                {
                    success = false;
                    ErrorReport.LogMessage("Different ids! Request ID : " + context.Request["ik_co_id"] +
                        ". Configuration ID : " + paymentsService.PaymentConfiguration.InkterkassaID);
                }

                // Verify Invoice Currency.
                if (context.Request["ik_cur"] != "RUB")
                {
                    success = false;
                    ErrorReport.LogMessage("Different currencies! Request currency : " + context.Request["ik_cur"]);
                }

                // Verify Invoice Status.
                if (context.Request["ik_inv_st"] != "success")
                {
                    success = false;
                    ErrorReport.LogMessage("Error during the processing of the invoice : " + context.Request["ik_inv_st"]);
                }

                // Verify signature.
                if (ComputeHash(context.Request) != context.Request["ik_sign"])
                {
                    success = false;
                    ErrorReport.LogMessage("Different signatures ! Request signature : " + context.Request["ik_sign"] + 
                        ". Computed signature : " + ComputeHash(context.Request));
                }

                // Retrieve Payment Invoice number
                long.TryParse(context.Request["ik_pm_no"], out paymentId);

                // Verify the order is not paid yet and the paid amount covers its total in RUB.
                var orderDetails = paymentsService.GetPaymentDetailsByInvoiceNumber(paymentId);
                decimal paidAmount;
                // An unparseable ik_am leaves paidAmount at 0, which fails the amount check for
                // any positive total.
                decimal.TryParse(context.Request["ik_am"], NumberStyles.Number, CultureInfo.InvariantCulture, out paidAmount);
                // A null orderDetails throws here and is caught below, giving a 400. The rate is 1
                // when the order is already in RUB, and 0 when the lookup finds no rate.
                decimal rate = Convert.ToDecimal(new CurrencyService().GetCurrencyRate(orderDetails.Currency, "RUB"));
                // The required amount is the total times the rate, rounded to 2 places. For
                // example, 10.00 at rate 90.5 needs 905.00, so 904.99 is rejected. A zero rate is
                // refused outright.
                if (orderDetails.Status == (byte)PaymentStatus.Paid || rate == 0 || paidAmount < decimal.Round(rate * orderDetails.Total, 2))
                {
                    success = false;
                    ErrorReport.LogMessage("Payment not accepted! Order status : " + (PaymentStatus)orderDetails.Status +
                        ". Request amount : " + context.Request["ik_am"]);
                }

                // Save to database
                if (success == true)
                {
                    // A failed save also turns the response into a 400.
                    if (paymentsService.SavePaymentDetails(paymentId, PaymentStatus.Paid, "Response DateTime: " + DateTime.Now.ToString()) == false)
                    {
                        success = false;
                        ErrorReport.LogMessage("Error while saving the payment.");
                    }
                }

            }
            catch (Exception ex)
            {
                success = false;
                ErrorReport.LogError(ex);
            }

            if (success == true)
            {
                // Reloaded to get the proforma invoice number for the email.
                var paymentDetails = paymentsService.GetPaymentDetailsByInvoiceNumber(paymentId);

                // The 200 is written before the email is sent, so a mail failure is only logged.
                context.Response.StatusCode = 200;
                context.Response.Write("");

                string bodyMessage = string.Format(EmailTemplatesManager.GetTemplateData("Interkassa.Notification.html"),
                                                   paymentId, paymentDetails.ProformaInvoiceNumber);

                var mailer = new CustomMailer();
                var mailConfiguration = mailer.Init(StoreConfiguration.Configuration, Resources.Dictionary.strMessageEPayBG, bodyMessage, null, true);

                if(!mailer.SendMail(mailConfiguration))
                    ErrorReport.LogError(mailer.ExceptionInfo);
            }
            else
            {
                context.Response.StatusCode = 400;
                context.Response.Write("Bad request!");
            }

            context.Response.End();
        }

        /// <summary>
        /// Writes every posted form field as "key : value", with keys in sorted order.
        /// </summary>
        private void LogRequestForm(HttpRequest request)
        {
            var form = request.Form;

            // Retrieve Form keys in alphabetical order
            var sortedKeys = new List<string>(form.AllKeys);
            sortedKeys.Sort();

            foreach (var key in sortedKeys)
            {
                ErrorReport.LogMessage(string.Format("{0} : {1}", key, form[key]));
            }
        }

        /// <summary>
        /// Joins the values of all form fields whose keys start with "ik_" (except ik_sign) in
        /// sorted key order, each followed by ":". The secret key is then appended, and the text is
        /// UTF-8 encoded, MD5 hashed and Base64 encoded. For example, ik_am=100 and ik_co_id=X give
        /// "100:X:" plus the key.
        /// </summary>
        private string ComputeHash(HttpRequest request)
        {
            string source = ""; // the source string to use for the generation of the signature

            var form = request.Form;

            // Retrieve Form keys in alphabetical order
            var sortedKeys = new List<string>(form.AllKeys);
            // Sort uses the default culture-sensitive string comparison.
            sortedKeys.Sort();

            foreach (var key in sortedKeys)
            {
                if (key != "ik_sign" && key.StartsWith("ik_"))
                {
                    source = source + form[key] + ":";
                }
            }

            source += paymentsService.PaymentConfiguration.InterkassaSecretKey;
            byte[] signatureSource = Encoding.UTF8.GetBytes(source);        // UTF-8 encryption process for source                     
            byte[] md5Hash = MD5.Create().ComputeHash(signatureSource);     // Apply MD5, method for obtaining the signature
            return Convert.ToBase64String(md5Hash);     // base64-encryption process for results of MD5
        }

        public bool IsReusable
        {
            get
            {
                return false;
            }
        }
    }
}
