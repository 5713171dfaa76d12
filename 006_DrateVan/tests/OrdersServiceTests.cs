/*
 * Tests how OrdersService turns a shopping cart into a warehouse order. The first test calls the
 * private row-building step through reflection, passes its result to the warehouse Order, and
 * checks the row's fields and the order total. The second runs SaveOrder against a database
 * address where nothing answers. It checks that the shop then stores neither an order nor a
 * payment and logs the failure.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Web;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Infrastructure.Services;
using DrateVan.Models;
using DrateVan.Models.DBContext;
using DrateVan.Models.Orders;
using DrateVan.Models.Payments;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using Telbebex.Data;
using Telbebex.Operations;
using Xunit;
using static Telbebex.Common.CommonModule;

namespace DrateVan.Tests
{
    [Collection("ErrorReport")]
    public class OrdersServiceTests
    {
        private static ShoppingCart Cart()
        {
            // ExchangeRate is static; setting it to 1 keeps the item's price of 12.5 unchanged as
            // the row's PriceOut below.
            WarehouseProConfiguration.ExchangeRate = 1;
            var cart = new ShoppingCart { Discount = 10 };
            cart.AddItem(3, "BGN", 1, new StoreItem { ID = 7, Code = "C7", Name = "Item 7", Measure1 = "pcs", Type = 1, PriceIn = 4, PriceOut2 = 12.5, PriceGroup = GoodPriceGroup.PriceOut2, Vat = 0.2 }, null);
            return cart;
        }

        /// <summary>
        /// SaveWarehouseProOrder builds the order only after the warehouse settings are read from
        /// SQL Server, so its row step is called here as it calls it, on the program's Order.
        /// </summary>
        [Fact]
        public void ACartRowBecomesARowOfTheWarehouseOrder()
        {
            var cart = Cart();
            var service = new OrdersService(null, null, null, null, null);
            // The arguments are the cart row, false, the cart discount and a rate of 1.0; a change
            // to the private method's name or parameters makes GetMethod or Invoke fail here.
            var data = (OperationData)typeof(OrdersService).GetMethod("AddWarehouseProOperationData", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(service, new object[] { cart.Items[0], false, cart.Discount, 1.0 });
            var database = new Database("127.0.0.1", "sa", "x", "telbebex", Database.DatabaseTypes.SQLServer);
            var order = new Order(database, database, new Telbebex.Setup.Configuration());
            order.AddOperationRow(data);

            DataRow row = order.OperationTable.Rows[0];
            // GoodID comes from the item's ID 7, Quantity from the cart's 3, PriceOut from
            // PriceOut2 and Discount from the cart's Discount of 10.
            Assert.Equal(7, row["GoodID"]);
            Assert.Equal(3.0, row["Quantity"]);
            Assert.Equal(12.5, row["PriceOut"]);
            Assert.Equal(10.0, row["Discount"]);
            Assert.Equal(true, row["IsFixedPrice"]);
            // The warehouse total must equal the cart's total with VAT and discount, to two
            // decimal places.
            Assert.Equal((double)cart.TotalWithVatAndDiscount, order.TotalSum, 2);
        }

        /// <summary>The warehouse document comes first: when its SQL Server does not answer, the shop keeps no order.</summary>
        [Fact]
        public void AnOrderTheWarehouseDoesNotTakeIsNotStoredInTheShop()
        {
            // A fresh log file lets the test find the logged failure and delete it afterwards.
            var log = Path.GetTempFileName();
            ErrorReport.LogFilePath = log;
            // The data context's static settings point at an address where no SQL Server answers,
            // so reading the warehouse settings fails.
            ECommerceProDataContext.DataSource = "127.0.0.1";
            ECommerceProDataContext.InitialCatalog = "telbebex";
            ECommerceProDataContext.UserID = "sa";
            ECommerceProDataContext.Password = "x";
            var orders = new ListRepository<StoreOrder>();
            var payments = new ListRepository<StorePaymentDetails>();
            var profiles = new ListRepository<UserProfile>();
            profiles.Rows.Add(new UserProfile { UserId = 5, PartnerID = 2 });
            // A current HttpContext is set only for the call and cleared right after it.
            HttpContext.Current = new HttpContext(new HttpRequest("", "http://127.0.0.1/Orders/Checkout", ""), new HttpResponse(new StringWriter()));

            var status = new OrdersService(orders, new ListRepository<QuickOrder>(), payments, new ListRepository<StoreItem>(), profiles)
                .SaveOrder(5, new StorePaymentDetails(), new DeliveryDetails(), false, Cart());
            HttpContext.Current = null;

            Assert.False(status.Status);
            Assert.Equal("The order could not be saved in the warehouse.", status.Message);
            Assert.Empty(orders.Rows);
            Assert.Empty(payments.Rows);
            // The log names the Configuration.Load call that failed, showing the save stopped at
            // the warehouse step.
            Assert.Contains("Telbebex.Setup.Configuration.Load", File.ReadAllText(log));
            File.Delete(log);
        }
    }
}
