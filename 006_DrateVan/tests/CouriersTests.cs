using System.IO;
using System.Web;
using DrateVan.Infrastructure.Services.Shipping;
using DrateVan.Models.Couriers;
using DrateVan.Models.Orders;
using DrateVan.Models.WarehousePro;
using Xunit;

namespace DrateVan.Tests
{
    public class CouriersTests
    {
        /// <summary>With Speedy activated (its client kept in the application), the bill of lading's form offers the courier's service types.</summary>
        [Fact]
        public void TheBillOfLadingOffersSpeedysServiceTypes()
        {
            HttpContext.Current = new HttpContext(new HttpRequest("", "http://127.0.0.1/Couriers/CreateBillOfLading", "orderId=3"), new HttpResponse(new StringWriter()));
            // as CouriersSettings.CreateCourierClients keeps it (its settings are read from SQL Server)
            HttpContext.Current.Application["SpeedyClient"] = new SpeedyServices.SpeedyClient("store", "x", Speedy_Services.Speedy_Soap_Service.paramLanguage.BG);
            var orders = new ListRepository<StoreOrder>();
            orders.Rows.Add(new StoreOrder { ID = 3 });

            var model = new SpeedyService(new ListRepository<StoreItemReference>(), orders, new ListRepository<BillOfLading>()).GetBillOfLadingViewModel(3);
            HttpContext.Current = null;

            Assert.False(model.HasError);
            Assert.Equal("1", Assert.Single(model.ServiceTypes).Value);
        }
    }
}
