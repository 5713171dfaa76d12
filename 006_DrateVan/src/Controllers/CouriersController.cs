/*
 * Exposes courier and delivery-point operations over HTTP: public price quotes and delivery-point
 * lists, plus administrator pages for courier orders and bills of lading. Each action asks
 * ShippingServiceFactory for a shipping service, either by delivery method or by order id, and
 * hands the work to it. The delivery-points service is fetched once in the constructor. The
 * injected shopping-cart service only supplies the current cart for price calculation. Results go
 * back as views, JSON, raw strings or a PDF file.
 */
using DrateVan.Infrastructure.Factories;
using DrateVan.Infrastructure.Services.Shipping;
using DrateVan.Models.Binders;
using DrateVan.Models.Configuration;
using DrateVan.Models.Couriers;
using DrateVan.Models.Orders;
using DrateVan.Models.ViewModels;
using ShippingDetails.Models;
using System.Net.Mail;
using System.Web;
using System.Web.Mvc;
using System.Web.Routing;
using DrateVan.Infrastructure.Services;
using System.Web.Script.Serialization;
using DrateVan.Filters;


namespace DrateVan.Controllers
{
    public class CouriersController : LocalizationController
    {
        IShoppingCartService scService;
        IDeliveryPointsService deliveryPointsService;

        public CouriersController(IShoppingCartService _scService)
        {
            scService = _scService;
            // The factory result is cast to IDeliveryPointsService, so the constructor throws
            // unless the factory returns an implementation of that interface for
            // DeliveryMethod.DeliveryPoint.
            deliveryPointsService = (IDeliveryPointsService)ShippingServiceFactory.GetInstance(DeliveryMethod.DeliveryPoint);
        }

        /// <summary>
        /// Returns the chosen courier's price for the current session cart already formatted as a
        /// JSON message, so the caller gets a string rather than a number.
        /// </summary>
        public string CalculateDeliveryPrice(Address destionatonAddress, DeliveryMethod deliveryMethod)
        {
            var service = ShippingServiceFactory.GetInstance(deliveryMethod);
            return service.CalculateDeliveryPriceAsJsonMessage(destionatonAddress, scService.GetShoppingCart());
        }

        [Authorize(Roles = "Administrator")]
        [HttpGet]
        public ActionResult CreateOrder()
        {
            var speedyService = ShippingServiceFactory.GetInstance(DeliveryMethod.SpeedyCourier);
            var result = speedyService.GetNotProcessedBillOfLadings();
            return View(result);
        }


        [HttpPost]
        [Authorize(Roles = "Administrator")]
        public ActionResult CreateOrder(int? orderId)
        {
            var speedyService = ShippingServiceFactory.GetInstance(DeliveryMethod.SpeedyCourier);

            // Every branch falls through to reload the unprocessed bills of lading, so the same
            // list is shown again after a missing id or a failed courier call, and on success no
            // message is set.
            if (!orderId.HasValue)
            {
                ViewData["error"] = true;
                ViewData["message"] = "Моля изберете номер на поръчка!";
            }
            else
            {
                var opStatus = speedyService.CreateOrder(orderId.Value);

                if (!opStatus.Status)
                {
                    ViewData["error"] = true;
                    ViewData["message"] = opStatus.Message;
                }
            }

            var result = speedyService.GetNotProcessedBillOfLadings();
            return View(result);
        }

        [Authorize(Roles = "Administrator")]
        [HttpGet]
        public ActionResult CreateBillOfLading(int orderId)
        {
            // This overload picks the shipping service that matches the given order rather than a
            // fixed courier.
            var service = ShippingServiceFactory.GetInstance(orderId);
            var viewModel = service.GetBillOfLadingViewModel(orderId);
            // The sender address comes from global courier settings and overwrites whatever the
            // service put in the view model.
            viewModel.MerchantAddress = CouriersSettings.GetInstance().GetSourceAddress();
            return View(viewModel);

        }

        [HttpPost]
        [Authorize(Roles = "Administrator")]
        public JsonResult CreateBillOfLading([ModelBinder(typeof(CreateBillofLadingBinder))]CreateBillOfLadingModel model)
        {
            // When the custom binder produces null, the action answers 400 with no body instead of
            // calling the service.
            if (model == null)
            {
                HttpContext.Response.StatusCode = 400;
                HttpContext.Response.StatusDescription = "Wrong parameter input";
                return null;
            }

            var service = ShippingServiceFactory.GetInstance(model.OrderId);
            var opStatus = service.CreateBillOfLading(model);

            return Json(opStatus);
        }

        [HttpGet]
        [Authorize(Roles = "Administrator")]
        public ActionResult PrintBillofLading(int orderId)
        {
            var service = ShippingServiceFactory.GetInstance(orderId);
            var fileContent = service.PrintBillofLading(orderId);
            // No extension is appended, so order 42 downloads as Bill_Of_Lading_42 with the PDF
            // content type.
            return File(fileContent, "application/pdf", "Bill_Of_Lading_" + orderId);
        }

        [HttpGet]
        [AllowAnonymous]
        public string GetDeliveryPoints()
        {
            var deliveryPoints = deliveryPointsService.GetDeliveryPoints();
            var serializer = new JavaScriptSerializer();
            return serializer.Serialize(deliveryPoints);
        }

        private static JavaScriptSerializer _serializer = new JavaScriptSerializer();
    }

}
