/*
 * Holds the store's payment settings in the StorePaymentsConfigurations table, grouped by the
 * EPay, Paypal and Interkassa prefixes, plus flags for payment on delivery and for adding shipping
 * to the total. IsValid checks that the fields one chosen processor needs are filled in. It reads
 * only those strings and never the Activate flags, so a processor can be active but incomplete, or
 * complete but inactive. DatabaseInit seeds a row with URLs, formats and modes but no secret keys,
 * so IsValid is false for Paypal, Epay and Interkassa until those keys are entered.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;
using DrateVan.Models.Payments;

namespace DrateVan.Models.Configuration
{
    [Table("StorePaymentsConfigurations")]
    public class StorePaymentsConfiguration
    {
         /// <summary>
         /// The database assigns this identity value when the row is inserted.
         /// </summary>
         [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
         [Key]
         public int ID
         {
             get;
             set;
         }

         [MaxLength(255)]
         public string EPaySubmitUrl
         {
             get;
             set;
         }

         public string EPayOkURL
         {
             get;
             set;
         }

         public string EPayCancelURL
         {
             get;
             set;
         }

         /// <summary>
         /// Composite format string with five placeholders; the seeded default fills them in order
         /// as the MIN, INVOICE, AMOUNT, EXP_TIME and DESCR fields.
         /// </summary>
         public string EPaySubmitDataFormat
         {
             get;
             set;
         }

         public string EPaySecretKey
         {
             get;
             set;
         }

         [MaxLength(255)]
         public string EPayMIN
         {
             get;
             set;
         }

         [MaxLength(255)]
         public string EPayPaymentMode
         {
             get;
             set;
         }

         public bool ActivateEpay
         {
             get;
             set;
         }

         [MaxLength(255)]
         public string PaypalSubmitUrl
         {
             get;
             set;
         }

         [MaxLength(255)]
         public string PaypalCommand
         {
             get;
             set;
         }

         [MaxLength(255)]
         public string PaypalPaymentButtonUrl
         {
             get;
             set;
         }

         [MaxLength(255)]
         [Infrastructure.Validators.Email]
         public string PaypalAccountEmail
         {
             get;
             set;
         }

         public string PaypalSecretKey
         {
             get;
             set;
         }

         public string PaypalFeedbackCommand
         {
             get;
             set;
         }

         /// <summary>
         /// At most three characters, enough for a three-letter currency code such as USD or EUR.
         /// </summary>
         [MaxLength(3)]
         public string PaypalCurrencyCode
         {
             get;
             set;
         }

         public bool ActivatePaypal
         {
             get;
             set;
         }

         public bool ActivateInterkassa
         {
             get;
             set;
         }

         public string InkterkassaID
         {
             get;
             set;
         }

         public string InterkassaSuccessUrl
         {
             get;
             set;
         }

         public string InterkassaErrorUrl
         {
             get;
             set;
         }


         public string InterkassaSecretKey
         {
             get;
             set;
         }

         public bool ActivatePaymentOnDelivery
         {
             get;
             set;
         }

         public bool IncludeShippingPriceInTotal
         {
             get;
             set;
         }

        /// <summary>
        /// Returns whether every field the processor needs is non-null and non-empty. Paypal needs
        /// its secret key, account email and currency code. Epay needs the OK and cancel URLs, its
        /// secret key and EPayMIN. Interkassa needs InkterkassaID and its secret key.
        /// </summary>
        public bool IsValid(PaymentProcessor_ paymentType)
        {
            switch (paymentType)
            {
                case PaymentProcessor_.Paypal:
                    return !String.IsNullOrEmpty(PaypalSecretKey) && !String.IsNullOrEmpty(PaypalAccountEmail) && !String.IsNullOrEmpty(PaypalCurrencyCode);

                case PaymentProcessor_.Epay:
                    return !String.IsNullOrEmpty(EPayOkURL) && !String.IsNullOrEmpty(EPayCancelURL) && !String.IsNullOrEmpty(EPaySecretKey) && !String.IsNullOrEmpty(EPayMIN);

                case PaymentProcessor_.Interkassa:
                    return !String.IsNullOrEmpty(InkterkassaID) && !String.IsNullOrEmpty(InterkassaSecretKey);
                    
            }

            // Any processor value without a case above needs no settings here and counts as valid.
            return true;
        }
    }
}
