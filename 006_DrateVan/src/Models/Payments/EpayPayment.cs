/*
 * Prepares the data an Epay payment form posts. The constructor reads the submit, OK and cancel
 * URLs, the payment mode and the data format from configuration, and it requires a merchant ID and
 * a secret key. Encoded fills the configured format with the merchant ID, invoice number, amount
 * and a date three days ahead, then Base64-encodes it. CheckSum signs that payload with the secret
 * key. The static GetCheckSum and ConvertInvoiceStatus handle incoming data: one computes the
 * checksum of a received string, the other maps a textual invoice status to PaymentStatus.
 */
using System;
using DrateVan.Infrastructure;
using DrateVan.Models.Configuration;

namespace DrateVan.Models.Payments
{
    public class EpayPayment : Payment
    {
        private String epaySubmitUrl;
        private String epaySubmitDataFormat;

        private String epayOkURL;
        private String epayCancelURL;

        private String epayPaymentMode;

        /// <summary>
        /// Static, so every instance shares the values set by the last constructor run.
        /// </summary>
        private static String min;

        private static String secretKey;

        public EpayPayment(StorePaymentsConfiguration conf, Int64 _proformInvoiceNumber, Decimal _total, Decimal _totalInPaymentProcessorCurrency, String _baseCurrency, String _description,
            Decimal shippingPrice, Boolean includeShippingPriceInTotal)
            : base(_proformInvoiceNumber, _total, _totalInPaymentProcessorCurrency, _baseCurrency, _description, shippingPrice, includeShippingPriceInTotal)
        {
            epaySubmitUrl = conf.EPaySubmitUrl;
            epayOkURL = conf.EPayOkURL;
            epayCancelURL = conf.EPayCancelURL;
            // Each '|' in the configured format becomes a line feed (char 10), so a multi-line
            // format can be written on one configuration line.
            epaySubmitDataFormat = conf.EPaySubmitDataFormat.Replace('|', Convert.ToChar(10));
            epayPaymentMode = conf.EPayPaymentMode;
            // The URLs are copied before these checks. An empty or null merchant ID or secret key
            // then stops construction with an exception, so a built instance always has both.
            if (String.IsNullOrEmpty(conf.EPayMIN))
            {
                throw new ArgumentNullException("Merchant ID (KIN) is not configured!");
            }
            else
            {
                min = conf.EPayMIN;
            }
            if (String.IsNullOrEmpty(conf.EPaySecretKey))
            {
                throw new ArgumentNullException("Merchant Secret key is not configured!");
            }
            else
            {
                // The key is stored in a static field, so it replaces the key of every existing
                // instance.
                secretKey = conf.EPaySecretKey;
            }
        }

        public String EpaySubmitUrl { get { return epaySubmitUrl; } }
        public String EpayCancelURL { get { return epayCancelURL; } }
        public String EpayOkURL { get { return epayOkURL; } }
        public String EpayPaymentMode { get { return epayPaymentMode; } }

        private String EpaySubmitDataFormat { get { return epaySubmitDataFormat; } }

        private static String MIN { get { return min; } }
        private static String SecretKey { get { return secretKey; } }

        public String Encoded
        {
            get
            {
                // The placeholders receive, in order, the merchant ID, the invoice number, the
                // amount, the due date and the description. An amount of 12.5 becomes "12.50", and
                // a comma decimal separator is turned into a dot. The date uses the current
                // culture's short date format.
                String param = String.Format(EpaySubmitDataFormat,
                    MIN,
                    ProformInvoiceNumber,
                    TotalInPaymentProcessorCurrency.ToString("0.00").Replace(",","."),
                    DateTime.Now.AddDays(3).ToShortDateString(),
                    Description);
                EncodingTools encT = new EncodingTools();

                return encT.Base64Encode(param);
            }
        }

        public String CheckSum
        {
            get
            {
                EncodingTools encT = new EncodingTools();
                // Rebuilds Encoded on each read, so it signs the payload as built at that moment,
                // keyed with the shared secret and the SHA_1 option.
                return encT.hmac(cryptoAlgorithm.SHA_1, Encoded, SecretKey);
            }
        }


        /// <summary>
        /// Checks incoming encoded data with the configured secret key.
        /// </summary>
        public static String GetCheckSum(String encodedParam, String secretKey)
        {

            EncodingTools encT = new EncodingTools();
            // Runs the same digest as CheckSum, but over a caller-supplied string and key, so the
            // result can be compared with a checksum that came with received data.
            return encT.hmac(cryptoAlgorithm.SHA_1, encodedParam, secretKey);
        }

        public static PaymentStatus ConvertInvoiceStatus(String invStatus)
        {
            // Matching is exact and case-sensitive. "paid", null or any unlisted text all return
            // PaymentStatus.Other.
            switch (invStatus)
            {
                case "PAID": { return PaymentStatus.Paid; }
                case "EXPIRED": { return PaymentStatus.Expired; }
                case "DENIED": { return PaymentStatus.Denied; }
                case "REJECTED": { return PaymentStatus.Rejected; }
                default: { return PaymentStatus.Other; }
            }
        }

        /// <summary>
        /// Fixed currency code; it does not follow BaseCurrency.
        /// </summary>
        public String EPayCurrency { get { return "BGN"; } }
    }
}
