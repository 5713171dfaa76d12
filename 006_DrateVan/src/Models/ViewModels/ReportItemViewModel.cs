/*
 * One row of a sales report, combining payment details, order and user profile. Its formatted
 * properties turn the payment's discount, total and shipping price into text using the
 * WarehousePro price format. PaymentDetails must be set before any formatted property is read, as
 * each dereferences it. HasPayment and IfBolExist are flags the caller fills in.
 */
namespace DrateVan.Models.ViewModels
{
    using DrateVan.Infrastructure;
    using DrateVan.Models.Couriers;
    using DrateVan.Models.Orders;
    using DrateVan.Models.Payments;
    using DrateVan.Models.Shopping_Cart;
    using DrateVan.Models.WarehousePro;
    using Models;
    using Resources;

    /// <summary>
    /// View Model used for representation of sales reports
    /// </summary>
    public class ReportItemViewModel
    {
        public StorePaymentDetails PaymentDetails { get; set; }
        public StoreOrder OrderDetails { get; set; }
        public UserProfile UserDetails { get; set; }

        public string ConfirmMessage
        {
            get
            {
                // Resource text, so the prompt follows the current UI culture.
                return Resources.Dictionary.strAlertConfirmOperation;
            }
        }

        public string FormattedDiscount
        {
            get
            {
                // A null discount is shown as zero in the same price format rather than left
                // blank.
                return this.PaymentDetails.Discount == null ? 0.00M.ToString(WarehouseProConfiguration.PriceFormatAsString) : this.PaymentDetails.Discount.Value.ToString(WarehouseProConfiguration.PriceFormatAsString);
            }
        }

        public string FormattedTotal
        {
            get
            {
                return this.PaymentDetails.Total.ToString(WarehouseProConfiguration.PriceFormatAsString);
            }
        }

        public string FormattedShippingPrice
        {
            get
            {
                // A null, zero or negative shipping price all show as "N/A". For example, 0.00
                // gives "N/A", while 5 is formatted as a price.
                if (this.PaymentDetails.ShippingPrice == null || this.PaymentDetails.ShippingPrice <= 0.0m)
                {
                    return "N/A";
                }

                return this.PaymentDetails.ShippingPrice.Value.ToString(WarehouseProConfiguration.PriceFormatAsString);
            }
        }

        public bool HasPayment { get; set; }

        public bool IfBolExist { get; set; }
    }
}
