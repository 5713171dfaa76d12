using ShippingDetails.Infrastructure;
using ShippingDetails.Models;
using System;
using System.Collections.Generic;

namespace ShippingDetails.Contracts
{
    public interface ICourier
    {
        /// <summary>
        /// Every courier returns its price as a decimal, for the whole list of packages sent
        /// between the two addresses.
        /// </summary>
        decimal CalculateShippingPrice(List<Package> packageItems, ShipmentInfo shipmentInfo, Address sourceAddress, Address destinationAddress);

        /// <summary>
        /// bolResult and courierSpecificParams are typed object, so each courier defines its own
        /// shapes for them.
        /// </summary>
        OperationStatus CreateBillofLading(List<Package> packageItems, ShipmentInfo shipmentInfo, Address sourceAddress, Address destinationAddress, out object bolResult, object courierSpecificParams = null);

        OperationStatus CreateOrder(List<long> BolIds, string ContactName, string phoneNumber, DateTime pickupDate, object additionalParams = null);
    }
}
