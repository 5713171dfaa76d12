/*
 * Declares courier shipping operations: pricing delivery of a cart to an address as a decimal or
 * as a JSON message, and starting delivery and creating courier orders by order ID. It also
 * builds, creates, prints and queries bills of lading, with printing returning raw bytes.
 */
namespace DrateVan.Infrastructure.Services.Shipping
{
    using System.Collections.Generic;
    using System.Web;
    using DrateVan.Models.Configuration;
    using Models.ViewModels;
    using Models;
    using Models.Common;
    using Models.Shopping_Cart;
    using DrateVan.Models.Couriers;
    using DrateVan.Infrastructure.Repositories;
    using DrateVan.Models.Orders;
    using Speedy_Services;
    using ShippingDetails;
    using ShippingDetails.Models;
    using DrateVan.Infrastructure.Services.Payments;
    using DrateVan.Models.Payments;

    public interface IShippingService
    {
        decimal CalculateDeliveryPrice(Address destinationAddress, ShoppingCart cart);

        string CalculateDeliveryPriceAsJsonMessage(Address destinationAddress, ShoppingCart cart);

        OperationStatus StartDeliveryProcess(int orderID);

        OperationStatus CreateOrder(int orderId);

        BillOfLadingViewModel GetBillOfLadingViewModel(int orderId);

        OperationStatus CreateBillOfLading(CreateBillOfLadingModel model);

        byte[] PrintBillofLading(int orderId);

        IEnumerable<BillOfLading> GetNotProcessedBillOfLadings();

        /// <summary>
        /// Lets callers check for an order's bill of lading before calling GetBol.
        /// </summary>
        bool BolExists(int orderId);

        BillOfLading GetBol(int orderId);
    }
}
