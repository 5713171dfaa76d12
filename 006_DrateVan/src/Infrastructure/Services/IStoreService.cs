/*
 * Declares catalogue operations on store items: listing a group's items with sorting, price group
 * and optional search text, fetching a single item, and checking a cart's quantities and minimum
 * quantities. It also covers resolving a lot from two option values, hiding prices in text, and
 * creating and updating per-item references with courier parameters. Saving store settings reports
 * an OperationStatus.
 */
using DrateVan.Models.Configuration;
using DrateVan.Models.Currency;

namespace DrateVan.Infrastructure.Services
{
    using System.Collections.Generic;
    using System.Web.Helpers;
    using System.Web.Mvc;
    using System.Web.UI.WebControls;
    using DrateVan.Controllers;
    using DrateVan.Infrastructure;
    using DrateVan.Infrastructure.Repositories;
    using DrateVan.Models;
    using DrateVan.Models.Shopping_Cart;
    using DrateVan.Models.WarehousePro;
    using Telbebex.Common;
    using Models.Common;
    using Resources;
    using System.Web;
    using Discounts;
    using System.Web.UI.WebControls.Expressions;
    using System.Web.Http;
    using WebMatrix.WebData;
    using Newtonsoft.Json.Linq;
    using DrateVan.Models.Payments;

    public interface IStoreService
    {
        IEnumerable<StoreItem> GetAllItemsInGroup(int itemsGroupId);
        /// <summary>
        /// searchText defaults to null, so callers may list a group without a search filter.
        /// </summary>
        IEnumerable<StoreItem> GetItemsList(int itemsGroupID, string sortColumn, CommonModule.GoodPriceGroup priceGroup, string searchText = null);
        StoreItem GetSingleItem(int itemID, CommonModule.GoodPriceGroup priceGroup);
        List<StoreItem> GetItemsQtty(ShoppingCart sc);
        OperationStatus SaveSettings(StoreConfiguration conf);
        bool ItemExists(int itemId);
        WarehouseProLot GetLotDetails(string option1, string option2, int itemID);
        /// <summary>
        /// Returns object, so callers get no compile-time type for the options.
        /// </summary>
        object GetItemOptions(int itemID);
        string HidePrices(string input);
        StoreItemReference GetStoreItemReference(int id);
        bool UpdateStoreItemReference(StoreItemReference itemRef, Models.ViewModels.ItemForCourierParams prms);
        StoreItemReference AddStoreItemReference(int itemId);
        /// <summary>
        /// The reference of the lowest item ID, with its StoreItem; null while none exists.
        /// </summary>
        StoreItemReference GetFirstStoreItemReference();
        OperationStatus ValidateMinQtty(ShoppingCart cart);
    }
}
