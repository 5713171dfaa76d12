/*
 * Returns payment-provider details and the list of payment types as serialized strings for script
 * callers. Each provider action uses the order ID held by IOrdersService rather than a request
 * parameter. The Interkassa details also receive the site's scheme, host and port from the current
 * request.
 */
using DrateVan.Infrastructure.Services;
using DrateVan.Infrastructure.Services.Payments;
using DrateVan.Models.Payments;
using System;
using System.Web;
using System.Web.Mvc;
using System.Web.Script.Serialization;

namespace DrateVan.Controllers
{
    public class PaymentsController : LocalizationController
    {
        IOrdersService ordersService;
        IPaymentsService paymentsService;

        public PaymentsController(IOrdersService _ordersService, IPaymentsService _paymentsService)
        {
            ordersService = _ordersService;
            paymentsService = _paymentsService;
        }

        public string GetEpayPaymentDetails()
        {
            return serializer.Serialize(paymentsService.GetEpayPaymentDetails(ordersService.OrderID));
        }

        public string GetInterkassaPaymentDetails(int orderID = -1)
        {
            // GetLeftPart(UriPartial.Authority) keeps only scheme, host and port, dropping path
            // and query.
            return serializer.Serialize(paymentsService.GetInterkassaPaymentDetails(ordersService.OrderID, Request.Url.GetLeftPart(UriPartial.Authority)));
        }

        public string GetPaypalPaymentDetails()
        {
            return serializer.Serialize(paymentsService.GetPaypalPaymentDetails(ordersService.OrderID));
        }

        public string GetPaymentTypes()
        {
            return serializer.Serialize(paymentsService.GetPaymentTypes());
        }

    }
}
