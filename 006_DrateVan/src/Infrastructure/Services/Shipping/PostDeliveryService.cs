/*
 * Prices delivery by post from the shared courier settings and leaves orders and bills of lading
 * to the base, which refuses bills for this method.
 */
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Couriers;
using DrateVan.Models.Orders;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using ShippingDetails.Models;

namespace DrateVan.Infrastructure.Services.Shipping
{
    /// <summary>Delivery by post: the default delivery price of the courier settings, when it is on.</summary>
    public class PostDeliveryService : ShippingServiceBase
    {
        public PostDeliveryService(IGenericRepository<StoreItemReference> _storeItemsRefRepo,
            IGenericRepository<StoreOrder> _storeOrdersRepo,
            IGenericRepository<BillOfLading> _billOfLadingsRepo)
            : base(_storeItemsRefRepo, _storeOrdersRepo, _billOfLadingsRepo)
        {
        }

        protected override string CourierName
        {
            // The name under which the base would look up bills for this method.
            get { return "Post"; }
        }

        public override decimal CalculateDeliveryPrice(Address destinationAddress, ShoppingCart cart)
        {
            var settings = CouriersSettings.GetInstance();
            // When Use_DDP is off, post delivery costs 0; otherwise ddp_Price is converted to
            // decimal, e.g. 4.5 gives 4.50.
            return settings.Use_DDP() ? (decimal)settings.ddp_Price : 0m;
        }
    }
}
