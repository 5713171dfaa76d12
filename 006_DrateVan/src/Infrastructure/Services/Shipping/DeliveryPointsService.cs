/*
 * Keeps the shop's pickup points in a generic repository and prices a delivery by the point chosen
 * in the destination address. Pricing and the admin edit and delete all look the point up through
 * GetDeliveryPoint, so an unknown ID throws when pricing but returns false when editing or
 * deleting. The order, item-reference and bill-of-lading repositories go to the shared base, which
 * files this method's bills under the name "DeliveryPoint".
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Couriers;
using DrateVan.Models.Orders;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using ShippingDetails.Models;

namespace DrateVan.Infrastructure.Services.Shipping
{
    /// <summary>
    /// Pickup from the shop's delivery points: the points themselves (admin pages) and the price
    /// of the point the customer chose.
    /// </summary>
    public class DeliveryPointsService : ShippingServiceBase, IDeliveryPointsService
    {
        private IGenericRepository<DeliveryPoint> deliveryPointsRepo;

        public DeliveryPointsService(IGenericRepository<DeliveryPoint> _deliveryPointsRepo,
            IGenericRepository<StoreItemReference> _storeItemsRefRepo,
            IGenericRepository<StoreOrder> _storeOrdersRepo,
            IGenericRepository<BillOfLading> _billOfLadingsRepo)
            : base(_storeItemsRefRepo, _storeOrdersRepo, _billOfLadingsRepo)
        {
            deliveryPointsRepo = _deliveryPointsRepo;
        }

        protected override string CourierName
        {
            // Matched against BillOfLading.CourierName by the base when it lists open bills, so it
            // must stay equal to the name stored with this method's bills.
            get { return "DeliveryPoint"; }
        }

        /// <summary>The price of the chosen point; an unknown point throws.</summary>
        public override decimal CalculateDeliveryPrice(Address destinationAddress, ShoppingCart cart)
        {
            // Only the point ID in the address counts; the cart plays no part in the price.
            var point = GetDeliveryPoint(destinationAddress.DeliveryPointID);
            if (point == null)
            {
                // CalculateDeliveryPriceAsJsonMessage catches this, logs it and answers Status
                // false instead of a price.
                throw new ArgumentException("Delivery point " + destinationAddress.DeliveryPointID + " was not found.");
            }
            return point.DeliveryPrice;
        }

        public IEnumerable<DeliveryPoint> GetDeliveryPoints()
        {
            // ToList runs the query here, so callers get a finished list ordered by ID.
            return deliveryPointsRepo.GetAll().OrderBy(x => x.ID).ToList();
        }

        public DeliveryPoint GetDeliveryPoint(int id)
        {
            // Null when no point has this ID; every caller below checks for that.
            return deliveryPointsRepo.FindBy(x => x.ID == id).FirstOrDefault();
        }

        /// <summary>The point gets its new ID.</summary>
        public bool AddDeliveryPoint(DeliveryPoint point)
        {
            deliveryPointsRepo.Add(point);
            // The result is the repository's Save answer, so false means the add was not stored.
            return deliveryPointsRepo.Save();
        }

        public bool DeleteDeliveryPoint(int id)
        {
            var point = GetDeliveryPoint(id);
            if (point == null)
            {
                return false;
            }
            deliveryPointsRepo.Delete(point);
            return deliveryPointsRepo.Save();
        }

        public bool UpdateDeliveryPoint(int id, DeliveryPoint point)
        {
            var stored = GetDeliveryPoint(id);
            if (stored == null)
            {
                return false;
            }
            // Only these five fields are copied onto the stored row; the ID inside the incoming
            // point is ignored, since the id argument picks the row.
            stored.DeliveryPrice = point.DeliveryPrice;
            stored.DeliveryCountry = point.DeliveryCountry;
            stored.DeliveryCity = point.DeliveryCity;
            stored.DeliveryAddress = point.DeliveryAddress;
            stored.DeliveryPostCode = point.DeliveryPostCode;
            return deliveryPointsRepo.Save();
        }
    }
}
