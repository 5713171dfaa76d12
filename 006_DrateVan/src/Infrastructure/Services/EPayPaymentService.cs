/*
 * HTTP handler that receives an ePay payment notification, checks its checksum and records each
 * reported invoice status through the payments service. The "encoded" parameter is Base64 text of
 * newline-separated lines. Each line is matched against an INVOICE/STATUS pattern. For each
 * matched invoice that exists, its status is saved and a notification email is sent. The handler
 * writes a single plain-text reply such as INVOICE=n:STATUS=OK, ERR or NO and ends the response.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Text.RegularExpressions;
using System.Security.Cryptography;
using DrateVan.Infrastructure.Services.Payments;
using DrateVan.Models.Payments;
using DrateVan.Infrastructure.Services;
using DrateVan.Models.Configuration;

namespace DrateVan.Infrastructure.Services
{
    public class EPayPaymentService : IHttpHandler
    {
        /// <summary>
        /// Resolved when the handler is created; IsReusable returns false, so each request gets its
        /// own instance.
        /// </summary>
        private IPaymentsService paymentsService = (IPaymentsService)NinjectCommonFactory.GetInstance(typeof(PaymentsService));

        public void ProcessRequest(HttpContext context)
        {
            string result = string.Empty;

            // Stays 0 in replies written before any invoice number has been parsed.
            long paymentId = 0;

            EncodingTools encTools = new EncodingTools();

            try
            {
                string encoded = null;
                string CHECKSUM = null;

                encoded = context.Request["encoded"];

                // "encoded" parameter is REQUIRED!
                if (encoded == null)
                {
                    context.Response.Write("POST data missing!");
                    ErrorReport.LogError(new Exception("POST data missing!"));
                    return;
                }
                
                CHECKSUM = context.Request["checksum"];

                // checksum parameter is REQUIRED!
                if (CHECKSUM == null)
                {
                    context.Response.Write("POST data missing!");
                    ErrorReport.LogError(new Exception("POST data missing!"));
                    return;
                }

                // The upper-cased checksum received must equal the value computed from the raw
                // encoded text and the configured secret key. On a mismatch nothing is decoded and
                // the reply names invoice 0.
                if (CHECKSUM.ToUpper() != EpayPayment.GetCheckSum(encoded, paymentsService.PaymentConfiguration.EPaySecretKey))
                {
                    result = "INVOICE=" + paymentId + ":STATUS=ERR";
                }
                else
                {
                    string rawData = encTools.Base64Decode(encoded);
                    // Character 10 is a line feed, so each notification line is matched on its
                    // own.
                    string[] data = rawData.Split(Convert.ToChar(10));

                    string invoiceStatusParameter;

                    // The optional PAY_TIME/STAN/BCODE tail is accepted, but only group 1 (invoice
                    // number) and group 2 (status) are read. For example,
                    // "INVOICE=123:STATUS=PAID" gives 123 and PAID.
                    string REGEX = @"^INVOICE=(\d+):STATUS=(PAID|DENIED|EXPIRED)(:PAY_TIME=(\d+):STAN=(\d+):BCODE=([0-9a-zA-Z]+))?$";

                    foreach (string line in data)
                    {
                        MatchCollection invoiceData = Regex.Matches(line, REGEX, RegexOptions.IgnoreCase);

                        foreach (Match match in invoiceData)
                        {
                            // A number too large for long fails TryParse and leaves paymentId at
                            // 0.
                            long.TryParse(match.Groups[1].Value, out paymentId);
                            invoiceStatusParameter = match.Groups[2].Value;

                            var paymentDetails = paymentsService.GetPaymentDetailsByInvoiceNumber(paymentId);

                            if (paymentDetails != null)
                            {
                                bool saved = paymentsService.SavePaymentDetails(paymentId, EpayPayment.ConvertInvoiceStatus(invoiceStatusParameter),
                                    line + " | Response DateTime: " + DateTime.Now.ToString());

                                if (saved)
                                {
                                    // The reply is overwritten for each matched line, so with
                                    // several invoices only the last one's outcome is returned.
                                    result = "INVOICE=" + paymentId + ":STATUS=OK";

                                    string bodyMessage = string.Format(EmailTemplatesManager.GetTemplateData("Epay.BG.Notification.html"), paymentId,
                                        paymentDetails.StoreOrder.OrderNumber);

                                    var mailer = new CustomMailer();
                                    VelvaZo.EmailConfiguration mailConfiguration = mailer.Init(StoreConfiguration.Configuration, Resources.Dictionary.strMessageEPayBG, bodyMessage, null, true);

                                    // A failed email turns the reply into ERR even though the
                                    // payment status is already saved.
                                    if (!mailer.SendMail(mailConfiguration))
                                    {
                                        ErrorReport.LogError(mailer.ExceptionInfo);
                                        result = "INVOICE=" + paymentId + ":STATUS=ERR";
                                    }
                                }
                                else
                                {
                                    result = "INVOICE=" + paymentId + ":STATUS=ERR";
                                }
                                // Reset so a handled invoice's number does not appear in a later
                                // catch reply before the next line's number is parsed.
                                paymentId = 0;
                            }
                            else
                            {
                                // An unknown invoice gives NO and nothing is saved.
                                result = "INVOICE=" + paymentId + ":STATUS=NO";
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                result = "INVOICE=" + paymentId + ":STATUS=ERR";
                ErrorReport.LogError(ex);
            }

            context.Response.Write(result);
            context.Response.End();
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
