using DrateVan.Models.Configuration;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace DrateVan.Models.Payments
{
    public class InterkassaPayment : Payment
    {
        public InterkassaPayment(StorePaymentsConfiguration conf, Int64 _proformInvoiceNumber, Decimal _total, Decimal _totalInInterkassaProcessorCurrency, String _baseCurrency, String _description,
            Decimal shippingPrice, Boolean includeShippingPriceInTotal,  String domainName)
            : base(_proformInvoiceNumber, _total, _totalInInterkassaProcessorCurrency, _baseCurrency, _description, shippingPrice, includeShippingPriceInTotal)
        {
            // Configuration values are copied as they are, with no empty checks as in the other
            // payment classes.
            this.KassaID = conf.InkterkassaID;

            this.SuccessUrl = conf.InterkassaSuccessUrl;

            this.ErrorUrl = conf.InterkassaErrorUrl;

            this._domain = domainName;

            this.SecretKey = conf.InterkassaSecretKey;
        }

        private String _domain { get; set; }

        /// <summary>
        /// URL of the service that receives the payment notifications
        /// </summary>
        public String InterractionUrl
        {
            get
            {
                // The domain is prefixed unchanged, so it must include the scheme and no trailing
                // slash.
                return this._domain + "/Infrastructure/Services/InterkassaPaymentService.ashx";
            }
        }

        /// <summary>
        /// Unique store ID in the payment service
        /// </summary>
        public String KassaID { get; private set; }

        /// <summary>
        /// URL, where the client is redirected after succesful payment
        /// </summary>
        public String SuccessUrl { get; private set; }

        /// <summary>
        /// Method for sending successful payment data
        /// </summary>
        public String SuccessMethod
        {
            get
            {
                return "get";
            }
        }

        /// <summary>
        /// URL, where the client is redirected after unsuccessful payment
        /// </summary>
        public String ErrorUrl { get; private set; }

        /// <summary>
        /// Method for sending unsuccessful payment data
        /// </summary>
        public String ErrorMethod
        {
            get
            {
                return "get";
            }
        }

        private String SecretKey { get; set; }

        public String InterkassaCurrency
        {
            get
            {
                return "RUB";
            }
        }

        /// <summary>
        /// Gets the signature.
        /// "ik_am:ik_co_id:ik_cur:ik_desc:ik_fal_m:
        /// ik_fal_u:ik_ia_u:ik_pm_no:ik_suc_m:ik_suc_u:secret_key"
        /// </summary>
        public String Signature
        {
            get
            {
                // Every value must equal the one posted in the form, or the service rejects the
                // signature.
                Dictionary<String, String> dataDictionary = new Dictionary<String, String>();
                dataDictionary.Add("ik_co_id", this.KassaID);
                dataDictionary.Add("ik_pm_no", ProformInvoiceNumber.ToString());
                // The invariant text, as the details' JSON gives the form its amount.
                dataDictionary.Add("ik_am", TotalInPaymentProcessorCurrency.ToString(CultureInfo.InvariantCulture));
                dataDictionary.Add("ik_cur", InterkassaCurrency);
                dataDictionary.Add("ik_desc", this.Description);
                dataDictionary.Add("ik_suc_u", this.SuccessUrl);
                dataDictionary.Add("ik_suc_m", this.SuccessMethod);
                dataDictionary.Add("ik_fal_u", this.ErrorUrl);
                dataDictionary.Add("ik_fal_m", this.ErrorMethod);
                dataDictionary.Add("ik_ia_u", this.InterractionUrl);

                List<String> keys = dataDictionary.Keys.ToList();
                // the data fields must be sorted in alphabetical order.
                keys.Sort();

                StringBuilder sb = new StringBuilder();

                foreach (String key in keys)
                {
                    // Each value is followed by a colon and the secret key comes last, e.g.
                    // "100.00:ID:RUB:...:key".
                    sb.Append(dataDictionary[key] + ":");
                }

                sb.Append(this.SecretKey);

                // Get a base-64 MD5 Hash.
                //"ik_am:ik_co_id:ik_cur:ik_desc:ik_fal_m:
                //ik_fal_u:ik_ia_u:ik_pm_no:ik_suc_m:ik_suc_u:secret_key"
                byte[] bytes = Encoding.UTF8.GetBytes(sb.ToString());
                MD5 md5 = MD5.Create();
                byte[] hash = md5.ComputeHash(bytes);
                // Base64 of the 16-byte MD5 digest.
                String encodedSign = Convert.ToBase64String(hash);

                return encodedSign;
            }
        }
    }
}
