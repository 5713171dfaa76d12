// Stand-in for the Speedy courier's SOAP client (SpeedyServices.SpeedyClient over the
// Speedy_Services service reference). The courier's web service is a server outside this program
// and cannot be had here, so this client takes the account as the real one does and answers every
// shipment call as an unreachable service would: prices throw, bills of lading and pickup orders
// come back refused with the reason, so the store's own error paths run. Its list of service types
// is its own single one, so the bill of lading's form has a service to offer.
using System;
using System.Collections.Generic;
using ShippingDetails.Contracts;
using ShippingDetails.Infrastructure;
using ShippingDetails.Models;

namespace Speedy_Services.Speedy_Soap_Service
{
    public enum paramLanguage
    {
        BG,
        EN
    }
}

namespace Speedy_Services
{
    /// <summary>The Speedy-specific part of a bill of lading, as the admin form posts it.</summary>
    public class SpeedyDeliveryParams
    {
        public bool BackDocumentsRequest { get; set; }
        public bool BackReceiptRequest { get; set; }
        public int ServiceTypeId { get; set; }
        public string PartnerNameSender { get; set; }
        public string Contents { get; set; }
        public string Packing { get; set; }
        public string SenderPhoneNumber { get; set; }
    }
}

namespace SpeedyServices
{
    public class SpeedyClient : ICourier
    {
        public const string Unreachable = "The Speedy web service cannot be reached from this host.";

        public SpeedyClient(string userName, string password, Speedy_Services.Speedy_Soap_Service.paramLanguage language)
        {
            UserName = userName;
            Language = language;
        }

        public string UserName { get; private set; }

        public Speedy_Services.Speedy_Soap_Service.paramLanguage Language { get; private set; }

        public decimal CalculateShippingPrice(List<Package> packageItems, ShipmentInfo shipmentInfo, Address sourceAddress, Address destinationAddress)
        {
            throw new InvalidOperationException(Unreachable);
        }

        public OperationStatus CreateBillofLading(List<Package> packageItems, ShipmentInfo shipmentInfo, Address sourceAddress, Address destinationAddress, out object bolResult, object courierSpecificParams = null)
        {
            bolResult = null;
            return new OperationStatus { Status = false, Message = Unreachable };
        }

        public OperationStatus CreateOrder(List<long> BolIds, string ContactName, string phoneNumber, DateTime pickupDate, object additionalParams = null)
        {
            return new OperationStatus { Status = false, Message = Unreachable };
        }

        /// <summary>The courier's service types for a bill of lading: its ID and name.</summary>
        public Dictionary<int, string> ListServices()
        {
            return new Dictionary<int, string> { { 1, "Standard" } };
        }

        /// <summary>The PDF of a bill of lading, which only the courier's server renders.</summary>
        public byte[] PrintBillOfLading(long bolId)
        {
            throw new InvalidOperationException(Unreachable);
        }
    }
}
