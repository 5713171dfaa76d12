/*
 * Checks, on in-memory repositories, which item reference the admin product-description page opens
 * when it is called without an item number.
 */
using System.Web.Mvc;
using DrateVan.Controllers;
using DrateVan.Infrastructure.Factories;
using DrateVan.Infrastructure.Services;
using DrateVan.Infrastructure.Services.Shipping;
using DrateVan.Models.Couriers;
using DrateVan.Models.Menu;
using DrateVan.Models.Orders;
using DrateVan.Models.WarehousePro;
using Xunit;

namespace DrateVan.Tests
{
    public class AdminTests
    {
        /// <summary>An item number not in the database opens the first referenced item (the default id is 1).</summary>
        [Fact]
        public void TheDescriptionOfAnItemNotInTheDatabaseIsTheFirstReferencedOne()
        {
            // Registers the delivery-point method with empty in-memory repositories, given in the
            // order its constructor takes: points, item references, orders, bills.
            ShippingServiceFactory.RegisterService(DeliveryMethod.DeliveryPoint, new CreationContext
            {
                ServiceType = typeof(DeliveryPointsService),
                CtorParams = new object[] { new ListRepository<DeliveryPoint>(), new ListRepository<StoreItemReference>(), new ListRepository<StoreOrder>(), new ListRepository<BillOfLading>() }
            });
            var items = new ListRepository<StoreItem>();
            items.Rows.Add(new StoreItem { ID = 7, Name = "Item 7" });
            items.Rows.Add(new StoreItem { ID = 9, Name = "Item 9" });
            var references = new ListRepository<StoreItemReference>();
            // The references are added out of ID order, so taking the first by position would open
            // item 9; the test expects the one with ID 1.
            references.Rows.Add(new StoreItemReference { ID = 2, ItemID = 9 });
            references.Rows.Add(new StoreItemReference { ID = 1, ItemID = 7 });
            var store = new StoreService(items, references, new ListRepository<WarehouseProLot>(), new ListRepository<WarehouseProStore>(),
                new ListRepository<WarehouseProVatGroup>(), new ListRepository<WarehouseProCurrency>(), new ListRepository<StoreMenuItem>());
            var admin = new AdminController(null, null, null, store, null, null, null, null, null);

            var page = (ViewResult)admin.ProductDescription();

            // Reference ID 1 belongs to item 7.
            Assert.Equal(7, ((StoreItemReference)page.Model).ItemID);
            // Opening the page must not add a reference.
            Assert.Equal(2, references.Rows.Count);
        }
    }
}
