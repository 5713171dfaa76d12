/*
 * Input for creating a bill of lading: order ID, shipment info, source address and Speedy delivery
 * parameters.
 */
using ShippingDetails.Models;
using Speedy_Services;

namespace DrateVan.Models.ViewModels
{
    public class CreateBillOfLadingModel
    {
        public int OrderId { get; set; }
        public ShipmentInfo ShipmentInfo { get; set; }
        public Address SourceAddress { get; set; }
        public SpeedyDeliveryParams SpeedyDeliveryParams { get; set; }
    }
}
