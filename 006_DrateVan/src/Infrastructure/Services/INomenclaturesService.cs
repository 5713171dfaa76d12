/*
 * Exposes lookup lists from the warehouse data: partners, objects, users, item groups (also as
 * menu items), currencies and price groups.
 */
namespace DrateVan.Infrastructure.Services
{
    using System;
    using System.Collections.Generic;
    using DrateVan.Models.WarehousePro;
    using DrateVan.Models;
    using Telbebex.Common;
    using System.Web;
    using DrateVan.Models.Menu;

    public interface INomenclaturesService
    {
        List<WarehouseProPartner> PartnersList { get; }
        List<WarehouseProObject> ObjectsList { get; }
        List<WarehouseProUser> UsersList { get; }
        List<StoreMenuItem> ItemGroupsAsMenuItems { get; }
        List<WarehouseProItemsGroup> ItemGroupsList { get; }
        List<WarehouseProCurrency> CurrenciesList { get; }
        /// <summary>
        /// Typed as System.Array rather than a generic list, so callers must cast its elements.
        /// </summary>
        Array PriceGroupList { get; }
    }
}
