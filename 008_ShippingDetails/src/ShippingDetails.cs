/*
 * Holds one shipment's inputs (distance, weight, size, address, city, currency) and two text
 * values behind an interface. Values are unvalidated auto-properties.
 */
namespace ShippingDetails
{
    public class ShippingDetails : IShippingDetails
    {

        /// <summary>
        /// ShippingCompanyName has no setter, so this stays empty unless code inside the class
        /// assigns it.
        /// </summary>
        private string _shippingCompanyName = "";
        /// <summary>
        /// Starts as a fixed label that callers may overwrite via DeliveryPriceAdditionalInfo.
        /// </summary>
        private string _deliveryPriceAdditionalInfo = "Цена за доставка: ";

        public double Distance { get; set; }

        public double Weight { get; set; }

        public double Size { get; set; }

        public string Address { get; set; }

        public string City { get; set; }

        public string Currency { get; set; }
        public string DeliveryPriceAdditionalInfo
        {
            get
            {
                return _deliveryPriceAdditionalInfo;
            }
            set
            {
                _deliveryPriceAdditionalInfo = value;
            }
        }
        public string ShippingCompanyName
        {
            get
            {
                return _shippingCompanyName;
            }
        }

        public decimal CalculateDeliveryPrice()
        {
            return 0.0m;
        }
    }

    /// <summary>
    /// Without a modifier this interface is internal, so only this assembly can use it.
    /// </summary>
    interface IShippingDetails
    {
        double Distance { get; set; }

        double Weight { get; set; }

        double Size { get; set; }

        string Address { get; set; }

        string City { get; set; }

        string Currency { get; set; }

        string DeliveryPriceAdditionalInfo { get; set; }

        string ShippingCompanyName { get; }

        decimal CalculateDeliveryPrice();
    }
}
