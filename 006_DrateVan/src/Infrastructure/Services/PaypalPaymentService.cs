/*
 * Handles PayPal's return call, which carries a transaction id in the "tx" request value, confirms
 * that transaction back with PayPal, and answers with a JSON-serialized OperationStatus.
 * PaypalCommunicationAuthenticate posts the id to PayPal and parses the invoice number and gross
 * amount out of the reply. It then converts the amount back into the order's currency and records
 * the order as Paid or Rejected through IPaymentsService. ProcessRequest sends a notification
 * e-mail and reports success only when that check returns true.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Collections.Specialized;
using System.Net;
using DrateVan.Infrastructure.Services.Payments;
using System.Text;
using System.Globalization;
using DrateVan.Models.Common;
using System.Web.Script.Serialization;
using DrateVan.Models.Payments;
using DrateVan.Infrastructure;
using DrateVan.Models.Configuration;

namespace DrateVan.Infrastructure.Services
{
    public class PaypalPaymentService : IHttpHandler
    {
        /// <summary>
        /// The service is resolved through NinjectCommonFactory when each handler instance is
        /// created. Because IsReusable is false, that happens on every request.
        /// </summary>
        private IPaymentsService paymentsService = (IPaymentsService)NinjectCommonFactory.GetInstance(typeof(PaymentsService));

        public void ProcessRequest(HttpContext context)
        {
            // A request without "tx" gets a plain message instead of JSON, and nothing is sent to
            // PayPal.
            if (context.Request["tx"] == null)
            {
                context.Response.Write("This service is accesible but its purpose is direct communication with Paypal!");
                ErrorReport.LogMessage("This service is accesible but its purpose is direct communication with Paypal!");
                return;
            }

            ErrorReport.LogMessage("Request from paypal received [" + DateTime.Now.ToShortDateString() + "]");


            string paypalTransactionId = context.Request["tx"];

            OperationStatus stat = new OperationStatus();

            // A false result covers all failed cases alike: a rejected reply, a parse failure, an
            // unavailable rate and an underpaid amount.
            if (PaypalCommunicationAuthenticate(paypalTransactionId))
            {
                ErrorReport.LogMessage("Paypal auth was established successfull [" + DateTime.Now.ToShortDateString() + "]");
                CustomMailer mailer = new CustomMailer();
                string msg = "An order was payed with PayPal. For more information - check you admin panel.";
                VelvaZo.EmailConfiguration emailConf = mailer.Init(StoreConfiguration.Configuration, 
                                                                                Resources.Dictionary.strMessagePaypalSubject,
                                                                                msg,
                                                                                null,
                                                                                true);
                // Status stays true even when the mail fails. Only the message gains the
                // mail-failure note, and the mailer's exception is logged.
                stat.Status = true;
                stat.Message = Resources.Dictionary.strMessagePaypalPaymentSuccess;
                if (!mailer.SendMail(emailConf, VelvaZo.Mailer.MailTextFormat.Html))
                {
                    stat.Message += " " + Resources.Dictionary.strAlertNotificationEmailFailed;
                    ErrorReport.LogError(mailer.ExceptionInfo);
                }
            }
            else
            {
                stat.Message = Resources.Dictionary.strAlertPaypalPaymentFailure;
                stat.Status = false;
            }

            // The JSON body is sent with a text/plain content type.
            JavaScriptSerializer js = new JavaScriptSerializer();
            context.Response.ContentType = "text/plain";
            context.Response.Write(js.Serialize(stat));
        }

        /// <summary>
        /// Returning false makes ASP.NET create a new handler instance for each request.
        /// </summary>
        public bool IsReusable
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Returns true only when PayPal answers SUCCESS in the configured currency and the paid
        /// amount, converted back, covers the order total. Whenever that reply check passes, the
        /// outcome is written to the payment record as Paid or Rejected. Any exception raised while
        /// parsing, looking up or saving is logged and yields false.
        /// </summary>
        private bool PaypalCommunicationAuthenticate(string paypalTransactionId)
        {
            using (WebClient webClient = new WebClient())
            {
                // The payment object is built only to supply the PayPal command and the submit
                // URL, and no order data goes into it.
                PaypalPayment paypalPaymentObj = new PaypalPayment(paymentsService.PaymentConfiguration);

                NameValueCollection data = new NameValueCollection();
                data.Add("cmd", paypalPaymentObj.PaypalFeedbackCommand);
                data.Add("at", PaypalPayment.PaypalSecretKey);
                data.Add("tx", paypalTransactionId);

                string url = paypalPaymentObj.PaypalSubmitUrl;
                bool confirmTransaction = false;

                // The posted form fields are cmd, at and tx. The reply body is then decoded as
                // UTF-8 text.
                byte[] response = webClient.UploadValues(url, data);
                try
                {
                    string responseString = UTF8Encoding.UTF8.GetString(response);

                    ErrorReport.LogMessage("Paypal result: " + responseString);

                    //just check for SUCCESS and the configured PayPal currency

                    if (responseString.Contains("mc_currency=" + paymentsService.PaymentConfiguration.PaypalCurrencyCode) && 
                        responseString.StartsWith("SUCCESS"))
                    {
                        // Parsing assumes the reply lists mc_gross before invoice, and invoice
                        // before protection_eligibility. The invoice text runs from "invoice=" up
                        // to "protection_eligibility=", and the gross text runs from "mc_gross="
                        // up to "invoice=". A missing or reordered field makes Substring or Parse
                        // throw, and the catch below turns that into false.
                        int invoiceNumberStartIndex = responseString.IndexOf("invoice=");
                        int invoiceNumberStopIndex = responseString.IndexOf("protection_eligibility=");
                        int invoiceNumberLength = invoiceNumberStopIndex - invoiceNumberStartIndex;

                        //get the invoice received from Paypal
                        long invoiceNumberFromPaypal = Int64.Parse(responseString.Substring(invoiceNumberStartIndex, invoiceNumberLength)
                                                                                  .Replace("invoice=", ""));

                        int convertedSumFromPaypalStartIndex = responseString.IndexOf("mc_gross=");
                        int convertedSumFromPaypalLength = invoiceNumberStartIndex - convertedSumFromPaypalStartIndex;
                        string tempTotalSumFromPaypal = responseString.Substring(convertedSumFromPaypalStartIndex, convertedSumFromPaypalLength).Replace("mc_gross=", "");

                        // InvariantCulture reads a dot as the decimal separator, as in "19.56",
                        // whatever the server culture is.
                        decimal convertedSumFromPaypal = Decimal.Parse(tempTotalSumFromPaypal, CultureInfo.InvariantCulture);

                        //get order payment details in order to convert the price back to the order currency
                        var paymentDetails = paymentsService.GetPaymentDetailsByInvoiceNumber(invoiceNumberFromPaypal);

                        CurrencyService cs = new CurrencyService();
                        // The rate runs from the order's own Currency to the PayPal currency, so
                        // dividing the PayPal amount by it gives an amount in the order's
                        // currency.
                        decimal currentRateFromPaypal = Convert.ToDecimal(cs.GetCurrencyRate(paymentDetails.Currency, paymentsService.PaymentConfiguration.PaypalCurrencyCode));
                        if (currentRateFromPaypal == 0)
                        {
                            ErrorReport.LogMessage("Paypal currency rate unavailable for invoice " + invoiceNumberFromPaypal);
                            return false;
                        }
                        
                        // Example: PayPal reports 20.00 at a rate of 2.0, which gives 10.00. An
                        // order Total of 10.00 is covered and becomes Paid, while 10.01 is not and
                        // becomes Rejected.
                        decimal convertedTotalValueToOriginal = decimal.Round(convertedSumFromPaypal / currentRateFromPaypal, 2);
                        //the paid value must cover the whole order total

                        PaymentStatus newOrderStatus = PaymentStatus.Rejected;
                        if (convertedTotalValueToOriginal >= decimal.Round(paymentDetails.Total, 2))
                        {
                            //if the paid value covers the order total - allow adding the transaction to the database
                            confirmTransaction = true;
                            //we need to update order status to "Paid"
                            newOrderStatus = PaymentStatus.Paid;
                        }
                        else
                        {
                            confirmTransaction = false;
                            //we need to update order status to "Rejected"
                            newOrderStatus = PaymentStatus.Rejected;
                        }
                        //after we final the variable we update the database
                        if (paymentsService.SavePaymentDetails(invoiceNumberFromPaypal, 
                                                               newOrderStatus, 
                                                               responseString +
                                                               " | Response DateTime: " + DateTime.Now.ToString()))
                        {
                            ErrorReport.LogMessage("Paypal transaction was commited to the database!");
                        }
                        else
                        {
                            //log exception
                            ErrorReport.LogMessage("Papal Error:" + "SavePaymentDetails(," + invoiceNumberFromPaypal + "," + newOrderStatus + "," + responseString + ")");
                        }
                    }

                    // confirmTransaction stays false when the reply does not start with SUCCESS or
                    // lacks the configured currency, and the payment record is then left
                    // untouched. The result of the save does not change the returned value.
                    return confirmTransaction;
                }
                catch (Exception ex)
                {
                    // A missing invoice record, parse failures and save exceptions all end here.
                    // They are logged and reported as not confirmed.
                    ErrorReport.LogError(ex);
                    return false;
                }
            }
        }
    }
}
