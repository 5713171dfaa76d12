/*
 * Form data for creating a bill of lading for one store order. It carries dropdown lists for buyer
 * and service types, an error flag and the merchant's address.
 */
using System;
using System.Collections.Generic;
using DrateVan.Models.Orders;
using DrateVan.Models.ViewModels;
using ShippingDetails;
using ShippingDetails.Models;

namespace DrateVan.Models.ViewModels
{
    public class BillOfLadingViewModel
    {
        public StoreOrder Order { get; set; }

        /// <summary>
        /// SelectListItem lists feed MVC dropdown helpers in the view.
        /// </summary>
        public List<System.Web.Mvc.SelectListItem> BuyerType { get; set; }

        public List<System.Web.Mvc.SelectListItem> ServiceTypes { get; set; }

        public Boolean HasError { get; set; }

        public Address MerchantAddress { get; set; }
    }
}
