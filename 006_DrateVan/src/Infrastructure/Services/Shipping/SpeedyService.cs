/*
 * Delivers through the Speedy courier, reaching it through a SpeedyClient read from the
 * application state on each use. Pricing and printing throw when no client is there, while the
 * form model, bill creation and pickup order report its absence in their status. A bill is made by
 * rebuilding the order's cart from its stored XML, turning the rows into packages and sending them
 * with the form's shipment data. The bill is then stored with a next-day deadline and the order
 * goes to Processing. CreateOrder later sends that bill for pickup and marks the order Processed,
 * and PrintBillofLading returns the courier's bytes for the stored bill.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Common;
using DrateVan.Models.Couriers;
using DrateVan.Models.Orders;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.ViewModels;
using DrateVan.Models.WarehousePro;
using ShippingDetails.Models;
using SpeedyServices;

namespace DrateVan.Infrastructure.Services.Shipping
{
    /// <summary>
    /// Delivery by the Speedy courier, through the client that CouriersSettings keeps in the
    /// application state ("SpeedyClient"): prices, bills of lading, their PDF and the pickup order.
    /// The packages are the cart's items with the weight and size of their item references.
    /// </summary>
    public class SpeedyService : ShippingServiceBase
    {
        public SpeedyService(IGenericRepository<StoreItemReference> _storeItemsRefRepo,
            IGenericRepository<StoreOrder> _storeOrdersRepo,
            IGenericRepository<BillOfLading> _billOfLadingsRepo)
            : base(_storeItemsRefRepo, _storeOrdersRepo, _billOfLadingsRepo)
        {
        }

        protected override string CourierName
        {
            // Stored with every bill made here and used by the base to list this courier's open
            // bills.
            get { return "Speedy"; }
        }

        /// <summary>Null while Speedy is not activated in the courier settings.</summary>
        private static SpeedyClient Client
        {
            get
            {
                // Outside a request there is no HttpContext, and the property answers null as it
                // does when no client is stored.
                var context = HttpContext.Current;
                return context == null ? null : context.Application["SpeedyClient"] as SpeedyClient;
            }
        }

        private static SpeedyClient RequireClient()
        {
            var client = Client;
            if (client == null)
            {
                // Callers that must return a value, such as pricing and printing, get an exception
                // instead of null.
                throw new InvalidOperationException(Resources.Dictionary.strSpeedyClientError);
            }
            return client;
        }

        /// <summary>A package a cart row (its quantity times the item's weight), from the item references.</summary>
        private List<Package> GetPackages(ShoppingCart cart)
        {
            var packages = new List<Package>();
            // Each cart row becomes one package; a row whose item is marked not deliverable is
            // skipped.
            foreach (var row in cart.Items)
            {
                // Only the first reference found for the item is used.
                var reference = storeItemsRefRepo.FindBy(x => x.ItemID == row.ItemID).FirstOrDefault();
                if (reference != null && !reference.IsDeliverable)
                {
                    continue;
                }
                // A row with no reference still ships, with weight 0, empty dimensions and not
                // fragile; otherwise the weight is the reference weight times the quantity, e.g.
                // 1.5 × 3 = 4.5.
                packages.Add(new Package
                {
                    Weight = reference == null ? 0 : reference.Weight * row.Qtty,
                    Dimensions = reference == null ? new Dimensions() : reference.Dimensions,
                    IsFragile = reference != null && reference.IsFragile,
                    Currency = cart.Currency
                });
            }
            return packages;
        }

        private static Address GetDestination(StoreOrder order)
        {
            // The street address of the order goes into Note.
            return new Address
            {
                Country = order.DeliveryCountry,
                City = order.DeliveryCity,
                PostCode = order.DeliveryPostCode,
                Note = order.DeliveryAddress
            };
        }

        public override decimal CalculateDeliveryPrice(Address destinationAddress, ShoppingCart cart)
        {
            var settings = CouriersSettings.GetInstance();
            // Source address and shipment info come from the courier settings; the Speedy client
            // returns the price.
            return RequireClient().CalculateShippingPrice(GetPackages(cart), settings.GetShipmentInfo(), settings.GetSourceAddress(), destinationAddress);
        }

        public override BillOfLadingViewModel GetBillOfLadingViewModel(int orderId)
        {
            // Starts from the base model, which has HasError true and empty lists, and fills in
            // what Speedy offers.
            var model = base.GetBillOfLadingViewModel(orderId);
            // Buyer "0" is the sender and "1" the receiver, which is selected by default.
            model.BuyerType = new List<SelectListItem>
            {
                new SelectListItem { Text = Resources.Dictionary.strSender, Value = "0" },
                new SelectListItem { Text = Resources.Dictionary.strReceiver, Value = "1", Selected = true }
            };
            // The form is usable only when the client exists and the order was found.
            model.HasError = Client == null || model.Order == null;
            if (Client != null)
            {
                // The courier's service list becomes the choices: the service name as text, its
                // key as value.
                model.ServiceTypes = Client.ListServices().Select(x => new SelectListItem { Text = x.Value, Value = x.Key.ToString() }).ToList();
            }
            return model;
        }

        /// <summary>The bill of lading of the order's cart; the order goes into processing.</summary>
        public override OperationStatus CreateBillOfLading(CreateBillOfLadingModel model)
        {
            var order = GetOrder(model.OrderId);
            var client = Client;
            if (order == null || client == null)
            {
                return new OperationStatus { Status = false, Message = Resources.Dictionary.strSpeedyClientError };
            }

            // The bill uses the cart stored with the order, not the customer's current one.
            var cart = ShoppingCart.DeserializeFromXml(order.ShoppingCartSerialized);
            object bolResult;
            // The courier's bill ID comes back through bolResult; it is read only after a
            // successful result.
            var result = client.CreateBillofLading(GetPackages(cart), model.ShipmentInfo, model.SourceAddress, GetDestination(order), out bolResult, model.SpeedyDeliveryParams);
            if (!result.Status)
            {
                return new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertSpeedyCommunicationFailure + " " + result.Message };
            }

            // The deadline is tomorrow; CreateOrder later sends it to the courier as the pickup
            // date.
            billOfLadingsRepo.Add(new BillOfLading { OrderId = order.ID, BolId = Convert.ToInt64(bolResult), Deadline = DateTime.Today.AddDays(1), CourierName = CourierName });
            // The && means the order moves to Processing only after the bill has been saved.
            var saved = billOfLadingsRepo.Save() && SetOrderStatus(order.ID, OrderStatus.Processing);
            return new OperationStatus { Status = saved, Message = saved ? Resources.Dictionary.strAlertDataStoredSuccessfully : Resources.Dictionary.strAlertDataStoreError };
        }

        /// <summary>Orders the pickup of the order's bill of lading; the order is then processed.</summary>
        public override OperationStatus CreateOrder(int orderId)
        {
            // The first bill for the order, of any courier.
            var bol = GetBol(orderId);
            var client = Client;
            if (bol == null || client == null)
            {
                return new OperationStatus { Status = false, Message = Resources.Dictionary.strSpeedyClientError };
            }

            var source = CouriersSettings.GetInstance().GetSourceAddress();
            // The sender is the store's SMTP sender and the phone comes from the source address in
            // the courier settings.
            var result = client.CreateOrder(new List<long> { bol.BolId }, Models.Configuration.StoreConfiguration.Configuration.SmtpSender, source.PhoneNumber, bol.Deadline);
            if (!result.Status)
            {
                return new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertSpeedyCommunicationFailure + " " + result.Message };
            }
            // The answer follows the courier's result; the outcome of this status save does not
            // change it.
            SetOrderStatus(orderId, OrderStatus.Processed);
            return new OperationStatus { Status = true, Message = result.Message };
        }

        public override byte[] PrintBillofLading(int orderId)
        {
            var bol = GetBol(orderId);
            if (bol == null)
            {
                throw new ArgumentException("Order " + orderId + " has no bill of lading.");
            }
            // Throws through RequireClient when Speedy is not active, after the bill check.
            return RequireClient().PrintBillOfLading(bol.BolId);
        }
    }
}
