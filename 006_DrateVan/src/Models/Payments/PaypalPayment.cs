/*
 * Holds the settings a PayPal payment form needs: submit and button URLs, account e-mail, secret
 * key, feedback command and currency, all read from configuration on top of the base payment
 * amounts. One constructor builds a full payment and requires the e-mail and key. The other builds
 * a configuration-only instance with zero amounts.
 */
using System;
using DrateVan.Infrastructure;
using DrateVan.Models.Configuration;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Models.Payments
{
    public class PaypalPayment : Payment
    {
        /// <summary>
        /// Static and exposed through a static property, so every instance and caller sees the key
        /// set by the most recent constructor call.
        /// </summary>
        private static String paypalSecretKey;

        private String paypalSubmitUrl;
        private String paypalPaymentButtonUrl;

        private String paypalAccountEmail;

        //The variable is read from the configuration. Valid values for paypal are
        //_cart, _xclick, _xclick-auto-billing, _xclick-subscriptions, _xclick-payment-plan, _xclick-post
        private String paypalFeedbackCommand;

        private String paypalCurrency;

        public PaypalPayment(StorePaymentsConfiguration conf, Int64 _proformInvoiceNumber, Decimal _total, Decimal _totalInPaymentProcessorCurrency, String _baseCurrency, String _description,
            Decimal _shippingPrice, Boolean _includeShippingPriceInTotal)
            : base(_proformInvoiceNumber, _total, _totalInPaymentProcessorCurrency, _baseCurrency, _description, _shippingPrice, _includeShippingPriceInTotal)
        {
            paypalSubmitUrl = conf.PaypalSubmitUrl;
            paypalPaymentButtonUrl = conf.PaypalPaymentButtonUrl;
            // An empty or null e-mail or secret key throws before the key is stored, so this
            // constructor never replaces the shared key with an empty value.
            if (String.IsNullOrEmpty(conf.PaypalAccountEmail))
            {
                throw new ArgumentNullException("Paypal account e-mail is not configured!");
            }
            else
            {
                paypalAccountEmail = conf.PaypalAccountEmail;
            }
            if (String.IsNullOrEmpty(conf.PaypalSecretKey))
            {
                throw new ArgumentNullException("Paypal Secret key is not configured!");
            }
            else
            {
                paypalSecretKey = conf.PaypalSecretKey;
            }
            paypalFeedbackCommand = conf.PaypalFeedbackCommand;
            paypalCurrency = conf.PaypalCurrencyCode;
        }

        /// <summary>
        /// Config-only instance: the invoice number, amounts and shipping are zero and the strings
        /// empty. Nothing is validated, and paypalCurrency is not assigned, so PaypalCurrency stays
        /// null for this instance.
        /// </summary>
        public PaypalPayment(StorePaymentsConfiguration conf) : base(0, 0.0M, 0.0M, "", "", 0.0M, false)
        {
            paypalSubmitUrl = conf.PaypalSubmitUrl;
            paypalPaymentButtonUrl = conf.PaypalPaymentButtonUrl;
            paypalAccountEmail = conf.PaypalAccountEmail;
            // Assigns the shared static key without the empty check, replacing whatever value an
            // earlier instance set.
            paypalSecretKey = conf.PaypalSecretKey;
            paypalFeedbackCommand = conf.PaypalFeedbackCommand;
        }

        public String PaypalSubmitUrl { get { return paypalSubmitUrl; } }
        public String PaypalPaymentButtonUrl { get { return paypalPaymentButtonUrl; } }
        public String PaypalAccountEmail { get { return paypalAccountEmail; } }
        public static String PaypalSecretKey { get { return paypalSecretKey; } }
        public String PaypalFeedbackCommand { get { return paypalFeedbackCommand; } }
        public String PaypalCurrency { get { return paypalCurrency; } }
    }
}
