/*
 * Holds what every delivery method shares: three repositories, the order-status changes and a JSON
 * wrapper around the price. Subclasses supply CourierName and CalculateDeliveryPrice; the wrapper
 * calls the latter and turns any exception into a failed status that names the admin e-mails.
 * Status changes go GetOrder, then SetOrderStatus, which saves the order repository. The
 * bill-of-lading members refuse by default, with a NoCourier status or an exception, until a
 * courier method overrides them, while the lookups by order and the open-bills list read the
 * shared bill repository.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;
using System.Web.Script.Serialization;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Common;
using DrateVan.Models.Configuration;
using DrateVan.Models.Couriers;
using DrateVan.Models.Orders;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.ViewModels;
using DrateVan.Models.WarehousePro;
using ShippingDetails.Models;

namespace DrateVan.Infrastructure.Services.Shipping
{
    /// <summary>
    /// What the delivery methods share: the item, order and bill-of-lading repositories of
    /// Global.asax, the delivery-price message and the order states of the delivery. Bills of
    /// lading belong to couriers; the methods without one refuse them.
    /// </summary>
    public abstract class ShippingServiceBase : IShippingService
    {
        /// <summary>
        /// Protected so that subclasses such as the Speedy method can read item references and
        /// store bills directly.
        /// </summary>
        protected IGenericRepository<StoreItemReference> storeItemsRefRepo;
        protected IGenericRepository<StoreOrder> storeOrdersRepo;
        protected IGenericRepository<BillOfLading> billOfLadingsRepo;

        protected ShippingServiceBase(IGenericRepository<StoreItemReference> _storeItemsRefRepo,
            IGenericRepository<StoreOrder> _storeOrdersRepo,
            IGenericRepository<BillOfLading> _billOfLadingsRepo)
        {
            storeItemsRefRepo = _storeItemsRefRepo;
            storeOrdersRepo = _storeOrdersRepo;
            billOfLadingsRepo = _billOfLadingsRepo;
        }

        /// <summary>The courier name written into the bills of lading of this method.</summary>
        protected abstract string CourierName { get; }

        /// <summary>
        /// Subclasses throw on input they cannot price; the JSON wrapper below relies on that to
        /// report errors.
        /// </summary>
        public abstract decimal CalculateDeliveryPrice(Address destinationAddress, ShoppingCart cart);

        /// <summary>{"Status":true,"Message":"4.50"}, or the error text with Status false.</summary>
        public string CalculateDeliveryPriceAsJsonMessage(Address destinationAddress, ShoppingCart cart)
        {
            var status = new OperationStatus();
            try
            {
                // "0.00" always gives two decimals, e.g. 4.5 becomes "4.50"; the separator follows
                // the current culture.
                status.Message = CalculateDeliveryPrice(destinationAddress, cart).ToString("0.00");
                status.Status = true;
            }
            catch (Exception ex)
            {
                ErrorReport.LogError(ex);
                status.Status = false;
                // The user-facing text is filled with the admin e-mail list, while the exception
                // text goes separately into Error.
                status.Message = string.Format(Resources.Dictionary.strAlertCalcDeliveryPriceError, StoreConfiguration.Configuration.SmtpAdminEmailsList);
                status.Error = ex.Message;
            }
            return new JavaScriptSerializer().Serialize(status);
        }

        protected StoreOrder GetOrder(int orderId)
        {
            // Null when no order has this ID.
            return storeOrdersRepo.FindBy(x => x.ID == orderId).FirstOrDefault();
        }

        protected bool SetOrderStatus(int orderId, OrderStatus status)
        {
            var order = GetOrder(orderId);
            if (order == null)
            {
                return false;
            }
            // The status is stored as a byte, so the enum value is cast down.
            order.Status = (byte)status;
            // True only when the order exists and the repository saves it.
            return storeOrdersRepo.Save();
        }

        /// <summary>The order goes into processing.</summary>
        public virtual OperationStatus StartDeliveryProcess(int orderID)
        {
            return SetOrderStatus(orderID, OrderStatus.Processing)
                ? new OperationStatus { Status = true, Message = Resources.Dictionary.strAlertEditSuccessful }
                : new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertStartDeliveryProcessError };
        }

        /// <summary>
        /// Reuses the start-delivery error text for every bill-of-lading action a method without a
        /// courier refuses.
        /// </summary>
        protected OperationStatus NoCourier()
        {
            return new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertStartDeliveryProcessError };
        }

        public virtual OperationStatus CreateOrder(int orderId)
        {
            return NoCourier();
        }

        public virtual BillOfLadingViewModel GetBillOfLadingViewModel(int orderId)
        {
            // HasError is true and both lists are empty, so a form built from this model has
            // nothing to choose; couriers override it.
            return new BillOfLadingViewModel
            {
                Order = GetOrder(orderId),
                BuyerType = new List<SelectListItem>(),
                ServiceTypes = new List<SelectListItem>(),
                HasError = true
            };
        }

        public virtual OperationStatus CreateBillOfLading(CreateBillOfLadingModel model)
        {
            return NoCourier();
        }

        public virtual byte[] PrintBillofLading(int orderId)
        {
            // Throws rather than returning an empty array, so callers cannot mistake a refusal for
            // an empty document.
            throw new InvalidOperationException(Resources.Dictionary.strAlertStartDeliveryProcessError);
        }

        /// <summary>This method's bills of lading whose orders are neither processed nor canceled.</summary>
        public IEnumerable<BillOfLading> GetNotProcessedBillOfLadings()
        {
            // IDs of the orders still open, fetched into memory once for the filter below.
            var open = storeOrdersRepo.FindBy(x => x.Status != (byte)OrderStatus.Processed && x.Status != (byte)OrderStatus.Canceled)
                .Select(x => x.ID).ToList();
            // ToList fetches this method's bills before the Contains filter, so the ID list is
            // checked in memory rather than inside the repository query.
            return billOfLadingsRepo.FindBy(x => x.CourierName == CourierName).ToList()
                .Where(x => open.Contains(x.OrderId))
                .ToList();
        }

        public bool BolExists(int orderId)
        {
            // Matches bills of any courier, not only this method's.
            return billOfLadingsRepo.FindBy(x => x.OrderId == orderId).Any();
        }

        public BillOfLading GetBol(int orderId)
        {
            // The first bill for the order, of any courier; null when there is none.
            return billOfLadingsRepo.FindBy(x => x.OrderId == orderId).FirstOrDefault();
        }
    }
}
