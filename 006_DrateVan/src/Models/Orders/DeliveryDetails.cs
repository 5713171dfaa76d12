using DrateVan.Models.Orders;

namespace DrateVan.Models.Orders
{
    // This class serves as a transition stage datatype between
    // source store deliveryType object (string) 
    // and quick order destinations and delivery address/costs.
    public class DeliveryDetails
    {
        // Точка доставки
        public int DeliveryPointID { get; set; }

        /// <summary>
        /// These fields mirror DeliveryPoint's address fields, so a chosen point can be copied
        /// across directly.
        /// </summary>
        public string DeliveryCountry { get; set; }

        public string DeliveryCity { get; set; }

        public string DeliveryAddress { get; set; }

        public string DeliveryPostCode { get; set; }

        // Способ доставки
        public DeliveryMethod DeliveryMethod { get; set; }
    }
}
