/*
 * Wraps a quick order with two free-text option strings and the status choices for its drop-down.
 */
using DrateVan.Models.Orders;
using System.Collections.Generic;
using System.Web.Mvc;

namespace DrateVan.Models.ViewModels
{
    public class QuickOrderViewModel
    {
        public QuickOrder Entity { get; set; }
        public string Option1 { get; set; }
        public string Option2 { get; set; }
        public List<SelectListItem> OrderStatuses { get; set; }
    }
}
