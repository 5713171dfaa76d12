/*
 * Abstract base for the payment processor classes. It keeps the invoice number, the amounts in the
 * base and processor currencies, the description and the shipping data that subclasses pass
 * through their constructors.
 */
using System;
using DrateVan.Infrastructure;
using DrateVan.Models.Configuration;

namespace DrateVan.Models.Payments
{
    public abstract class Payment
    {
        protected Int64 proformInvoiceNumber;
        protected Decimal total;
        protected String description;
        protected Decimal totalInPaymentProcessorCurrency;
        protected String baseCurrency;

        protected Decimal shippingPrice;
        protected Boolean includeShippingPriceInTotal;




        /// <summary>
        /// Values are stored as given. Rounding happens only when the totals are read, so the
        /// fields keep full precision.
        /// </summary>
        protected Payment(Int64 _proformInvoiceNumber, Decimal _total, Decimal _totalInPaymentProcessorCurrency, String _baseCurrency, String _description,
            Decimal _shippingPrice, Boolean _includeShippingPriceInTotal)
        {
            proformInvoiceNumber = _proformInvoiceNumber;
            total = _total;
            totalInPaymentProcessorCurrency = _totalInPaymentProcessorCurrency;
            description = _description;
            baseCurrency = _baseCurrency;
            shippingPrice = _shippingPrice;
            includeShippingPriceInTotal = _includeShippingPriceInTotal;
        }

        public Decimal Total
        {
            get
            {
                // Math.Round on a decimal rounds half to even: 2.345 gives 2.34, while 2.355 gives
                // 2.36.
                return Math.Round(total, 2);
            }
        }

        public Decimal TotalInPaymentProcessorCurrency
        {
            get
            {
                // Same half-to-even rounding as Total. Subclasses format this rounded value when
                // they build processor data.
                return Math.Round(totalInPaymentProcessorCurrency, 2);
            }
        }

        public Int64 ProformInvoiceNumber { get { return proformInvoiceNumber; } }

        public String Description { get { return description; } }

        public String BaseCurrency { get { return baseCurrency; } }

        /// <summary>
        /// Shipping is only stored here; neither total in this class adds it.
        /// </summary>
        public Decimal ShippingPrice { get { return shippingPrice; } }

        public Boolean IncludeShippingPriceInTotal { get { return includeShippingPriceInTotal; } }
    }
}
