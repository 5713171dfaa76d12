/*
 * Builds processor-specific payment requests for Epay, PayPal and Interkassa, lists the payment
 * methods switched on in the configuration, and reads and writes stored payment records and the
 * payment configuration. Each builder checks the configuration for its processor and loads the
 * order's StorePaymentDetails. It then converts the order total from the store's default currency
 * with CurrencyService and passes both the original and the converted totals to the payment
 * object. The PaymentConfiguration property reads the repository again on every access, so all
 * methods work from its first row. SavePaymentDetails is the write path used after a processor
 * reports back, and it matches records by proforma invoice number.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Configuration;
using DrateVan.Models.Payments;
using DrateVan.Infrastructure;

namespace DrateVan.Infrastructure.Services.Payments
{
    public class PaymentsService : IPaymentsService
    {
        private readonly IGenericRepository<StorePaymentsConfiguration> storePaymentConfigurationsRepo;
        private readonly IGenericRepository<StorePaymentDetails> storePaymentDetailsRepo;

        public PaymentsService(IGenericRepository<StorePaymentsConfiguration> _storePaymentConfigurationsRepo, 
            IGenericRepository<StorePaymentDetails> _storePaymentDetailsRepo)
        {
            storePaymentConfigurationsRepo = _storePaymentConfigurationsRepo;
            storePaymentDetailsRepo = _storePaymentDetailsRepo;
        }


        /// <summary>
        /// Each read calls GetAll() again and takes the first row. First() throws
        /// InvalidOperationException when no configuration row exists.
        /// </summary>
        public StorePaymentsConfiguration PaymentConfiguration
        {
            get
            {
                return storePaymentConfigurationsRepo.GetAll().First();
            }
        }


        /// <summary>
        /// Returns null when Epay is not valid in the configuration or no rate is available.
        /// First() throws if the order has no payment details row, and ShippingPrice.Value throws
        /// if the shipping price is null.
        /// </summary>
        public EpayPayment GetEpayPaymentDetails(int orderID)
        {
            if (!PaymentConfiguration.IsValid(PaymentProcessor_.Epay))
            {
                return null;
            }

            var storeOrderPaymentDetails = storePaymentDetailsRepo.FindBy(x => x.OrderID == orderID).First();
            CurrencyService cs = new CurrencyService();
            // Epay amounts are always converted into BGN, whatever the store's default currency
            // is.
            double rate = cs.GetCurrencyRate(StoreConfiguration.Configuration.DefaultCurrency, "BGN");

            // A rate of 0 is treated as unavailable, so no payment object is built instead of one
            // with a zero converted amount.
            if (rate == 0)
            {
                return null;
            }

            // The rate is multiplied, not divided: a rate of 2.0 and a Total of 10.00 give a
            // converted value of 20.00, and the unconverted Total is passed alongside it.
            decimal convertedValue = Convert.ToDecimal(rate) * (storeOrderPaymentDetails.Total);

            return new EpayPayment(PaymentConfiguration, 
                storeOrderPaymentDetails.ProformaInvoiceNumber, 
                storeOrderPaymentDetails.Total, 
                convertedValue, 
                StoreConfiguration.Configuration.DefaultCurrency, 
                storeOrderPaymentDetails.Description, 
                storeOrderPaymentDetails.ShippingPrice.Value,
                PaymentConfiguration.IncludeShippingPriceInTotal);
        }


        public PaypalPayment GetPaypalPaymentDetails(int orderID)
        {
            if (!PaymentConfiguration.IsValid(PaymentProcessor_.Paypal))
            {
                return null;
            }

            var storeOrderPaymentDetails = storePaymentDetailsRepo.FindBy(x => x.OrderID == orderID).First();
            CurrencyService cs = new CurrencyService();
            // Unlike Epay, the target currency comes from the configuration's PaypalCurrencyCode.
            // PaypalPaymentService later divides PayPal's reported amount by a rate to the same
            // currency.
            double rate = cs.GetCurrencyRate(StoreConfiguration.Configuration.DefaultCurrency, PaymentConfiguration.PaypalCurrencyCode);

            if (rate == 0)
            {
                return null;
            }

            decimal convertedValue = Convert.ToDecimal(rate) * (storeOrderPaymentDetails.Total);

            return new PaypalPayment(PaymentConfiguration,
                storeOrderPaymentDetails.ProformaInvoiceNumber,
                storeOrderPaymentDetails.Total,
                convertedValue,
                StoreConfiguration.Configuration.DefaultCurrency,
                storeOrderPaymentDetails.Description,
                storeOrderPaymentDetails.ShippingPrice.Value, 
                PaymentConfiguration.IncludeShippingPriceInTotal);
        }


        public InterkassaPayment GetInterkassaPaymentDetails(int orderID, string domainName)
        {
            if (!PaymentConfiguration.IsValid(PaymentProcessor_.Interkassa))
            {
                return null;
            }

            StorePaymentDetails storeOrderPaymentDetails = storePaymentDetailsRepo.FindBy(x => x.OrderID == orderID).First();
            CurrencyService cs = new CurrencyService();

            // The rate starts at 1 so that a store already using RUB skips the lookup, and the
            // converted value then equals the Total.
            double rate = 1;

            if (StoreConfiguration.Configuration.DefaultCurrency != "RUB")
            {// because Interkassa does not support any other except RUB 
                rate = cs.GetCurrencyRate(StoreConfiguration.Configuration.DefaultCurrency, "RUB");    
            }

            if (rate == 0)
            {
                return null;
            }

            decimal convertedValue = Convert.ToDecimal(rate) * (storeOrderPaymentDetails.Total);

            return new InterkassaPayment(PaymentConfiguration,
                storeOrderPaymentDetails.ProformaInvoiceNumber,
                storeOrderPaymentDetails.Total,
                convertedValue,
                StoreConfiguration.Configuration.DefaultCurrency,
                storeOrderPaymentDetails.Description,
                storeOrderPaymentDetails.ShippingPrice.Value,
                PaymentConfiguration.IncludeShippingPriceInTotal,
                domainName);
        }


        /// <summary>
        /// Maps the numeric enum value, as a string, of each activated processor to a display name.
        /// Activation is found by reflection: every public configuration property whose name starts
        /// with "Activate" is read. The rest of that name must equal a PaymentProcessor_ member
        /// name.
        /// </summary>
        public Dictionary<string, string> GetPaymentTypes()
        {
            Dictionary<string, int> paymentTypes = new Dictionary<string, int>();
            Dictionary<string, string> results = new Dictionary<string, string>();

            //get all payment processor 
            foreach (var d in Enum.GetValues(typeof(PaymentProcessor_)))
            {
                // Enum names become keys, so a suffix such as "Paypal" taken from "ActivatePaypal"
                // can be looked up to its numeric value.
                paymentTypes.Add(d.ToString(), (int)d);
            }

            Type conType = this.PaymentConfiguration.GetType();
            PropertyInfo[] pubProperties = conType.GetProperties();
            bool activatePropertyVal;

            foreach (PropertyInfo propInfo in pubProperties)
            {
                if (propInfo.Name.StartsWith("Activate"))
                {
                    try
                    {
                        // The cast sits inside the try, so a property whose value is null or not a
                        // bool counts as inactive instead of aborting the whole list.
                        activatePropertyVal = (bool)propInfo.GetValue(PaymentConfiguration, null);
                    }
                    catch
                    {
                        activatePropertyVal = false;
                    }

                    if (activatePropertyVal)
                    {
                        string tempProperty = propInfo.Name.Replace("Activate", "");
                        // Throws KeyNotFoundException when the suffix matches no enum member name.
                        string value = paymentTypes[tempProperty].ToString();
                        // The display text comes from the resource entry "str" plus the suffix,
                        // such as "strPaypal". A missing or empty entry falls back to the bare
                        // suffix.
                        string result = Resources.Dictionary.ResourceManager.GetString("str" + tempProperty);
                        if (string.IsNullOrEmpty(result))
                        {
                            result = tempProperty;
                        }
                        // Dictionary.Add throws on a duplicate key, so no two activated properties
                        // may resolve to the same enum value.
                        results.Add(value, result);
                    }
                }
            }

            return results;
        }


        /// <summary>
        /// First() throws InvalidOperationException when no record carries this invoice number.
        /// </summary>
        public StorePaymentDetails GetPaymentDetailsByInvoiceNumber(long proformaInvoiceNo)
        {
            var resultTransaction =  storePaymentDetailsRepo
                .FindBy(x => x.ProformaInvoiceNumber == proformaInvoiceNo)
                .First();

            return resultTransaction;
        }


        public bool SavePaymentDetails(long proformaInvoiceNo, PaymentStatus status, string paymentProcessorResponse)
        {
            //first we need to find the order
            StorePaymentDetails paymentDetails = storePaymentDetailsRepo.FindBy(x => x.ProformaInvoiceNumber == proformaInvoiceNo).FirstOrDefault();
            // FirstOrDefault lets a missing invoice be logged and reported as false instead of
            // throwing.
            if (paymentDetails != null)
            {
                // The status is stored as its byte value, and the processor's raw response is kept
                // next to it.
                paymentDetails.Status = (byte)status;
                paymentDetails.PaymentProcessorResponseData = paymentProcessorResponse;
            }
            else
            {
                ErrorReport.LogMessage("Invoice number " + proformaInvoiceNo + " not found!");
                return false;
            }

            // Save() persists the modified record, and its result becomes the return value.
            return storePaymentDetailsRepo.Save();
        }


        public bool SavePaymentSettings(StorePaymentsConfiguration newConf)
        {
            // The configuration is replaced rather than edited: the row with the same ID is
            // deleted, newConf is added, and one Save() commits both. First() throws if no row has
            // that ID.
            var old = storePaymentConfigurationsRepo.FindBy(x => x.ID == newConf.ID).First();
            storePaymentConfigurationsRepo.Delete(old);
            storePaymentConfigurationsRepo.Add(newConf);
            return storePaymentConfigurationsRepo.Save();
        }
    }
}
