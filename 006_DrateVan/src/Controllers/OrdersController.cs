/*
 * Handles checkout and the administrator's order reports. SaveQuickOrder and SaveOrder each check
 * stock minimums on a cart, hand it to IOrdersService and return the serialized OperationStatus to
 * the script caller. SaveOrder also prices delivery through the factory-chosen shipping service
 * and releases the session cart only after a successful save. Report actions page their data
 * through PagingHelper, which remembers page size and offset per report in session state. Update
 * and delete actions report through TempData and redirect back to the matching report.
 */
using DrateVan.Filters;
using DrateVan.Infrastructure.Services;
using DrateVan.Infrastructure.Services.Payments;
using DrateVan.Models.ViewModels;
using DrateVan.Models.Payments;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Web;
using System.Web.Mvc;
using System.Web.Script.Serialization;
using WebMatrix.WebData;
using static Telbebex.Common.CommonModule;
using DrateVan.Models.Orders;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.Configuration;
using DrateVan.Models.Common;
using DrateVan.Infrastructure.Factories;
using DrateVan.Models.Couriers;

namespace DrateVan.Controllers
{
    public class OrdersController : LocalizationController
    {
        IShoppingCartService scService;
        IOrdersService ordersService;
        IReportsService reportsService;
        IStoreService storeService;
        IPaymentsService paymentsService;
        IAccountsService accountsService;

        public OrdersController(IShoppingCartService _scService, IOrdersService _ordersService, IReportsService _reportsService,
            IStoreService _storeService, IPaymentsService _paymentsService, IAccountsService _accountsService)
        {
            scService = _scService;
            ordersService = _ordersService;
            reportsService = _reportsService;
            storeService = _storeService;
            paymentsService = _paymentsService;
            accountsService = _accountsService;
        }

        /// <summary>
        /// Takes take and skip from session when the caller passes -1, and otherwise stores the
        /// passed value for the next request. A missing page size falls back to the
        /// ReportItemsPerPage setting, or to 10 if that does not parse. Changing the page size
        /// resets the offset: with 10 stored, a request with take 20 and skip 30 ends with take 20
        /// and skip 0, both saved.
        /// </summary>
        private void PagingHelper(ref int take, ref int skip, string sessKeyTake, string sessKeySkip)
        {
            if (skip == -1)
            {
                if (Session[sessKeySkip] == null)
                {
                    skip = 0;
                }
                else
                {
                    // Session values are unboxed as int, so these keys must only ever hold ints
                    // written by this method.
                    skip = (int)Session[sessKeySkip];
                }
            }
            else
            {
                Session[sessKeySkip] = skip;
            }

            if (take == -1)
            {
                if (Session[sessKeyTake] == null)
                {
                    if (!int.TryParse(ConfigurationManager.AppSettings["ReportItemsPerPage"], out take))
                    {
                        take = 10;
                    }
                }
                else
                {
                    take = (int)Session[sessKeyTake];
                }
            }
            else
            {
                if (Session[sessKeyTake] != null && (int)Session[sessKeyTake] != take)
                {
                    skip = 0;
                    Session[sessKeySkip] = 0;
                }

                Session[sessKeyTake] = take;
            }
        }

        [HttpPost]
        [AuthorizeSubmit]
        public string SaveQuickOrder(QuickOrderViewModel model)
        {
            // A quick order uses a fresh one-item cart with quantity 1 in the store's default
            // currency, separate from the session cart.
            ShoppingCart qoCart = new ShoppingCart();

            GoodPriceGroup priceGroup = accountsService.GetPriceGroup();

            var qoItem = storeService.GetSingleItem(model.Entity.ProductID, priceGroup);
            // Lot details are looked up with two empty strings and only the product ID.
            var lotInfo = storeService.GetLotDetails("", "", model.Entity.ProductID);

            qoCart.AddItem(1, StoreConfiguration.Configuration.DefaultCurrency, StoreConfiguration.Configuration.DefaultCurrencyID
                , qoItem, lotInfo);

            OperationStatus opStatusMiniQntty = storeService.ValidateMinQtty(qoCart);
            if (!opStatusMiniQntty.Status)
            {
                // The stock message is prefixed to the detail returned by validation, and the
                // order is not saved.
                opStatusMiniQntty.Message = Resources.Dictionary.strAlertProductNotInStock + opStatusMiniQntty.Message;
                return serializer.Serialize(opStatusMiniQntty);
            }

            OperationStatus opStatus = ordersService.SaveQuickOrder(model, qoCart);
            return serializer.Serialize(opStatus);
        }

        [HttpPost]
        [AuthorizeSubmit]
        [Authorize]
        public string SaveOrder(StorePaymentDetails paymentDetails, DeliveryDetails deliveryDetails)
        {
            ShoppingCart scCart = scService.GetShoppingCart();
            OperationStatus statusMiniQntty = storeService.ValidateMinQtty(scCart);
            OperationStatus opStatus = new OperationStatus();
            if (!statusMiniQntty.Status)
            {
                statusMiniQntty.Message = Resources.Dictionary.strAlertProductNotInStock + statusMiniQntty.Message;
                return serializer.Serialize(statusMiniQntty);
            }
            // The free-text delivery address travels in the Note field of the shipping address,
            // next to city, post code, country and delivery point.
            ShippingDetails.Models.Address address = new ShippingDetails.Models.Address()
            {
                PostCode = deliveryDetails.DeliveryPostCode,
                City = deliveryDetails.DeliveryCity,
                Country = deliveryDetails.DeliveryCountry,
                Note = deliveryDetails.DeliveryAddress,
                DeliveryPointID = deliveryDetails.DeliveryPointID
            };

            var service = ShippingServiceFactory.GetInstance(deliveryDetails.DeliveryMethod);

            decimal ShippingPrice;
            try
            {
                // Any exception from the price calculation stops the order with a message that
                // includes the configured admin e-mail list.
                ShippingPrice = service.CalculateDeliveryPrice(address, scCart);
            }
            catch (Exception)
            {
                opStatus.Message = String.Format(Resources.Dictionary.strAlertCalcDeliveryPriceError, StoreConfiguration.Configuration.SmtpAdminEmailsList);
                opStatus.Status = false;
                return serializer.Serialize(opStatus);
            }

            // The computed price overwrites whatever shipping price the client posted.
            paymentDetails.ShippingPrice = ShippingPrice;

            // The order owner comes from the logged-in user's name, not from posted data.
            var orderUserID = WebSecurity.GetUserId(User.Identity.Name);

            var includeShippingPriceInTotal = paymentsService.PaymentConfiguration.IncludeShippingPriceInTotal;
            opStatus = ordersService.SaveOrder(orderUserID, paymentDetails, deliveryDetails, includeShippingPriceInTotal, scCart);

            if (opStatus.Status)
            {
                // On failure the session cart stays as it was.
                scService.ReleaseShoppingCart();
            }

            return serializer.Serialize(opStatus);
        }

        [Authorize]
        public string GetOrderItems()
        {
            List<ReportItemViewModel> report = ordersService.GetUserOrdersReport(WebSecurity.CurrentUserId);
            // UserDetails is cleared on every row before serializing, so the JSON sent to the
            // customer leaves that data out.
            report.ForEach(x => { x.UserDetails = null; });
            return serializer.Serialize(report);
        }

        #region Reports Actions

        [Authorize(Roles = "Administrator")]
        public ActionResult Reports()
        {
            return View();
        }

        [Authorize(Roles = "Administrator")]
        public ActionResult QuickOrdersReport(int take = -1, int skip = -1)
        {
            PagingHelper(ref take, ref skip, "sessQuickOrdersReportTake", "sessQuickOrdersReportSkip");

            QuickOrdersListViewModel qoReportModel = ordersService.GetQuickOrdersReport(take, skip);
            return View(qoReportModel);
        }

        [Authorize(Roles = "Administrator")]
        public ActionResult StandardOrdersReport(int take = -1, int skip = -1)
        {
            PagingHelper(ref take, ref skip, "sessStandardOrdersReportTake", "sessStandardOrdersReportSkip");

            var report = ordersService.GetStandardOrdersReport(take, skip);

            var shippingService = ShippingServiceFactory.GetInstance(DeliveryMethod.SpeedyCourier);
            // Bill-of-lading checks run only when the Speedy courier is activated in settings,
            // with one BolExists call per report row; otherwise IfBolExist is left unset here.
            if (CouriersSettings.GetInstance().sp_Activated)
            {
                foreach (var item in report.Report)
                {
                    item.IfBolExist = shippingService.BolExists(item.OrderDetails.ID);
                }
            }

            return View(report);
        }

        [Authorize(Roles = "Administrator")]
        public ActionResult UpdateOrder(int orderID)
        {
            ReportViewModel reportItem = ordersService.GetReportItemViewModel(orderID);
            return View(reportItem);
        }

        [HttpPost]
        [Authorize(Roles = "Administrator")]
        public ActionResult UpdateOrder(ReportViewModel model)
        {
            if (ordersService.UpdateOrder(model))
            {
                TempData["message"] = Resources.Dictionary.strAlertEditSuccessful;
            }
            else
            {
                TempData["message"] = Resources.Dictionary.strAlertEditError;
            }

            return RedirectToAction("StandardOrdersReport");
        }

        [HttpPost]
        [Authorize(Roles = "Administrator")]
        public EmptyResult ChangeQuickOrderStatus(int orderid, byte status)
        {
            // The response is empty, so the caller gets no indication of success.
            ordersService.ChangeQuickOrderStatus(orderid, status);
            return new EmptyResult();
        }

        [Authorize(Roles = "Administrator")]
        public ActionResult DeleteOrder(int orderID)
        {
            if (ordersService.DeleteOrder(orderID))
            {
                TempData["message"] = Resources.Dictionary.strAlertDeleteSuccessful;
            }
            else
            {
                TempData["message"] = Resources.Dictionary.strAlertDeleteError;
            }

            return RedirectToAction("StandardOrdersReport");
        }


        [Authorize(Roles = "Administrator")]
        public RedirectToRouteResult DeleteQuickOrder(int id)
        {
            ordersService.DeleteQuickOrder(id);
            return RedirectToAction("QuickOrdersReport");
        }

        #endregion
    }
}
