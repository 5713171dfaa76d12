/*
 * Builds the drop-down items for the delivery methods, naming each one from the resource
 * dictionary.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;

namespace DrateVan.Models.Orders
{
    public static class DeliveryMethodExtensions
    {
        /// <summary>
        /// Every delivery method as a list item (value: its number); the one whose number is
        /// selectedValue is selected, -1 selects none.
        /// </summary>
        public static List<SelectListItem> ToSelectList(this DeliveryMethod method, int selectedValue)
        {
            // The value the method is called on does not change the list; only selectedValue
            // decides the selection.
            return Enum.GetValues(typeof(DeliveryMethod)).Cast<DeliveryMethod>()
                .Select(x => new SelectListItem
                {
                    Text = GetName(x),
                    Value = ((int)x).ToString(),
                    Selected = (int)x == selectedValue
                })
                .ToList();
        }

        private static string GetName(DeliveryMethod method)
        {
            // Every value other than the two named, the post method included, is shown with the
            // post text.
            switch (method)
            {
                case DeliveryMethod.SpeedyCourier:
                    return Resources.Dictionary.strCourier;
                case DeliveryMethod.DeliveryPoint:
                    return Resources.Dictionary.strDeliveryPoint;
                default:
                    return Resources.Dictionary.strPost;
            }
        }
    }
}
