/*
 * Serves the shop catalogue from the warehouse database: it reads store items, merges in each
 * item's optional reference row (visibility, HTML description, SEO link), adds stock totals, price
 * group and VAT rate, and can search and sort the result. GetItemsList and GetSingleItem share one
 * pipeline: load items, apply references and visibility, then AddPriceGroup, GetQttyInStore and
 * CalculateVat. Cart checks reuse GetQttyInStore through GetItemsQtty. Lot lookups run SQL against
 * the Lots and Store tables. Store settings are written to the shared
 * StoreConfiguration.Configuration object. Item references can be read, created and updated.
 */
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Menu;
using DrateVan.Models.ViewModels;
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Collections.Generic;
using DrateVan.Models.Common;
using DrateVan.Models.Configuration;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using static Telbebex.Common.CommonModule;
using System.Text.RegularExpressions;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>
    /// Holds no state of its own apart from the injected repositories, so each call reads the
    /// current data from them.
    /// </summary>
    public class StoreService : IStoreService
    {
        private IGenericRepository<StoreItem> storeItemsRepo;
        private IGenericRepository<StoreItemReference> storeItemsRefRepo;
        private IGenericRepository<WarehouseProLot> storeLotsRepo;
        private IGenericRepository<WarehouseProStore> wpStoreRepo;
        private IGenericRepository<WarehouseProVatGroup> vatGroupsRepo;
        private IGenericRepository<WarehouseProCurrency> currenciesRepo;
        private IGenericRepository<StoreMenuItem> storeMenuRepo;


        #region Constructor
        public StoreService(IGenericRepository<StoreItem> _storeItemsRepo,
            IGenericRepository<StoreItemReference> _storeItemsRefRepo,
            IGenericRepository<WarehouseProLot> _storeLotsRepo,
            IGenericRepository<WarehouseProStore> _wpStoreRepo,
            IGenericRepository<WarehouseProVatGroup> _vatGroupsRepo,
            IGenericRepository<WarehouseProCurrency> _currenciesRepo,
            IGenericRepository<StoreMenuItem> _storeMenuRepo)
        {
            this.storeItemsRepo = _storeItemsRepo;
            this.storeItemsRefRepo = _storeItemsRefRepo;
            this.storeLotsRepo = _storeLotsRepo;
            this.wpStoreRepo = _wpStoreRepo;
            this.vatGroupsRepo = _vatGroupsRepo;
            this.currenciesRepo = _currenciesRepo;
            this.storeMenuRepo = _storeMenuRepo;
        }
        #endregion


        #region Get Methods

        /// <summary>
        /// Replaces the list with one whose items carry their summed stock; the list is passed by
        /// ref because the join builds a new list instead of changing the old one.
        /// </summary>
        private void GetQttyInStore(ref List<StoreItem> items)
        {
            // Only store rows whose ObjectID is among the configured goods sources count. For
            // example, rows of 3 and 2 for the same GoodID give a Qtty of 5.
            var qttyInStore =
                from store in wpStoreRepo.GetAll()
                where StoreConfiguration.Configuration.GoodsSourceObjects.Contains(store.ObjectID)
                group store by store.GoodID
                into storeGr
                select new
                {
                    GoodID = storeGr.Key,
                    Qtty = storeGr.Sum(row => row.Qtty)
                };

            // The totals are materialised once here, so the join below does not run the grouping
            // query again.
            var qttyList = qttyInStore.ToList();

            // Left join: an item with no counted store rows gets a quantity of 0, not a missing
            // entry.
            items = (from x in items
                     join y in qttyList on x.ID equals y.GoodID into gr
                     from g in gr.DefaultIfEmpty()
                     select x.AddQtty(g == null ? 0 : g.Qtty)).ToList();
        }

        /// <summary>
        /// Sort items by sortColumn.
        /// </summary>
        /// <param name="items">List with all items before sort.</param>
        private void SortItems(string sortColumn, ref List<StoreItem> items)
        {
            // Any value other than "Code" or "Price", including null, sorts by Name; all three
            // sorts are ascending.
            switch (sortColumn)
            {
                case "Code":
                    items = items.OrderBy(x => x.Code).ToList();
                    break;
                case "Price":
                    items = items.OrderBy(x => x.PriceOutCurrency).ToList();
                    break;
                default:
                    items = items.OrderBy(x => x.Name).ToList();
                    break;
            }
        }

        /// <summary>
        /// Add the corresponding price group to all returned items.
        /// </summary>
        private void AddPriceGroup(GoodPriceGroup priceGroup, List<StoreItem> items)
        {
            foreach (var item in items)
            {
                item.PriceGroup = priceGroup;
            }
        }

        /// <summary>
        /// Calculate the value of VAT.
        /// </summary>
        private void CalculateVat(List<StoreItem> items)
        {
            WarehouseProVatGroup wpVatGroupItem;
            foreach (StoreItem item in items)
            {
                // First() throws InvalidOperationException if no VAT group matches the item's
                // TaxGroup, so every item needs an existing group.
                wpVatGroupItem = vatGroupsRepo.FindBy(x => x.ID == item.TaxGroup).First();
                // VATValue is stored as a percentage and turned into a fraction here, so 20
                // becomes 0.2.
                item.Vat = wpVatGroupItem.VATValue / 100;
            }
        }

        #endregion


        #region Helpers

        /// <summary>
        /// Hides the price fields in the json string and returns it
        /// </summary>
        public string HidePrices(string input)
        {
            // Matches "PriceIn" or "PriceOut" plus one or two digits, then a colon and a run of
            // digits, dots and commas. The run also takes the comma after the value, so
            // {"PriceIn":1.5,"PriceOut1":2} becomes {"PriceOut1":2} and then {}.
            Regex rgx = new Regex("\"PriceIn\":[\\d\\.,]+|\"PriceOut[\\d]{1,2}\":[\\d\\.,]+");

            return rgx.Replace(input, "");
        }



        /// <summary>
        /// Get all items in the given shopping cart and returns the amount asked for
        /// </summary>
        /// <param name="sc">Shopping cart</param>
        /// <returns>List with items - StoreItem list.</returns>
        public List<StoreItem> GetItemsQtty(ShoppingCart sc)
        {
            // Collects the cart's warehouse items so their current stock can be filled in by
            // GetQttyInStore.
            List<StoreItem> items = new List<StoreItem>();

            foreach (ShoppingCartItem i in sc.Items)
            {
                items.Add(i.WarehouseProItem);
            }
            GetQttyInStore(ref items);
            return items;
        }


        /// <summary>
        /// Get all items in the given group.
        /// </summary>
        /// <returns>List with items - StoreItem list.</returns>
        public IEnumerable<StoreItem> GetItemsList(int itemsGroupID, string sortColumn, GoodPriceGroup priceGroup, string searchText = null)
        {
            IEnumerable<StoreItem> allItems;
            // Group 1 and group -1 point to the same items, so 1 is mapped to -1 before filtering.
            if (itemsGroupID == 1)
            {
                itemsGroupID = -1;
            }

            // Filters by group only when there is no search text and the id is above -2. Any
            // search text, or an id of -2 or less, loads every item that is not deleted, so a
            // search covers the whole catalogue.
            if (itemsGroupID > -2 && string.IsNullOrEmpty(searchText))
            {
                allItems = storeItemsRepo.FindBy(x => x.Deleted != -1 && x.GroupID == itemsGroupID).ToList();
            }
            else
            {
                allItems = storeItemsRepo.FindBy(x => x.Deleted != -1).ToList();
            }

            // The join with the menu table is an inner join, so only items whose GroupID matches a
            // StoreMenuItem.WHPGroupID are kept. The join with references is a left join, so items
            // without a reference row stay in with a null ItemReference.
            var itemsWithRef = from x in allItems
                               join y in storeItemsRefRepo.GetAll().ToList() on x.ID equals y.ItemID into composition
                               join z in storeMenuRepo.GetAll().ToList()
                                   on x.GroupID equals z.WHPGroupID
                               from composite in composition.DefaultIfEmpty()
                               select new { Item = x, ItemReference = composite };

            // Changes the StoreItem objects themselves. When the query is enumerated again below,
            // the same objects come back with SeoLink and DescriptionUI already set.
            foreach (var itemWithRef in itemsWithRef)
            {
                if (itemWithRef.ItemReference != null)
                {
                    itemWithRef.Item.SeoLink = itemWithRef.ItemReference.SeoLink;
                    if (!String.IsNullOrEmpty(itemWithRef.ItemReference.HtmlDescription))
                        itemWithRef.Item.DescriptionUI = itemWithRef.ItemReference.HtmlDescription;
                    else
                        itemWithRef.Item.DescriptionUI = itemWithRef.Item.Description;
                }
            }

            {
                // Items with no reference row count as visible; only a reference with IsVisible
                // false hides an item.
                var itemsWithRefVisible = itemsWithRef.Where(c => c.ItemReference == null || c.ItemReference.IsVisible == true);
                var items = itemsWithRefVisible.Select(c => c.Item).ToList();
                #region Search
                if (searchText != null)
                {
                    // The search text is URL-decoded, stripped of spaces and lowercased. For
                    // example, "Red%20Cup" becomes "redcup", which matches a name of "Red Cup".
                    searchText = System.Web.HttpUtility.UrlDecode(searchText);
                    searchText = searchText.Replace(" ", "").ToLower();
                    // DescriptionUI has its HTML tags removed before matching, so markup in an
                    // HTML description never matches the search text.
                    items = items.Where(x =>
                        x.Code.Replace(" ", "").ToLower().Contains(searchText) ||
                        x.Name.Replace(" ", "").ToLower().Contains(searchText) ||
                        x.Description.Replace(" ", "").ToLower().Contains(searchText) ||
                        x.DescriptionUI.StripHtmlTags().Replace(" ", "").ToLower().Contains(searchText)
                        ).ToList();
                }
                #endregion

                // Order matters: the price group is set first, then GetQttyInStore replaces the
                // list, so sorting and VAT run on the list that carries quantities.
                AddPriceGroup(priceGroup, items);
                GetQttyInStore(ref items);
                SortItems(sortColumn, ref items);
                CalculateVat(items);
                return items;
            }

        }


        /// <summary>
        /// Get single item from WarehousePro database.
        /// </summary>
        /// <returns>The single item</returns>
        public StoreItem GetSingleItem(int itemID, GoodPriceGroup priceGroup)
        {
            // The first lookup returns null for a missing or deleted item before the reference
            // join is run.
            StoreItem item = storeItemsRepo.FindBy(x => x.ID == itemID && x.Deleted != -1).FirstOrDefault();

            if (item == null)
            {
                return null;
            }

            // Left join with the item's reference; the item is still found when it has no
            // reference row.
            var itemsWithRef = from x in storeItemsRepo.FindBy(x => x.ID == itemID).ToList()
                               join y in storeItemsRefRepo.FindBy(x => x.ItemID == itemID).ToList() on x.ID equals y.ItemID into output
                               where x.ID == itemID
                               from z in output.DefaultIfEmpty()
                               select new { item = x, itemRef = z };

            var itemWithRef = itemsWithRef.FirstOrDefault();

            if (itemWithRef == null)
            {
                return null;
            }

            // An item is hidden only when a reference exists and marks it invisible.
            if (itemWithRef.itemRef != null && itemWithRef.itemRef.IsVisible == false)
            {
                return null;
            }

            var itemRef = itemWithRef.itemRef;
            item = itemWithRef.item;

            // A non-empty HTML description from the reference wins; otherwise the plain
            // Description is shown.
            if (itemWithRef.itemRef != null && !String.IsNullOrEmpty(itemRef.HtmlDescription))
                item.DescriptionUI = itemRef.HtmlDescription;
            else
                item.DescriptionUI = item.Description;

            var items = new List<StoreItem>() { item };
            AddPriceGroup(priceGroup, items);
            GetQttyInStore(ref items);

            CalculateVat(new List<StoreItem>() { item });

            return item;
        }

        public bool ItemExists(int itemId)
        {
            // Counts rows with this ID even when they are marked Deleted == -1, unlike the other
            // lookups in this class.
            return storeItemsRepo.FindBy(x => x.ID == itemId).Count() > 0;
        }



        /// <summary>
        /// Get all items in the given group.
        /// </summary>
        /// <returns>List with items - StoreItem list.</returns>
        public IEnumerable<StoreItem> GetAllItemsInGroup(int itemsGroupId)
        {
            // Uses the same mapping of group 1 to -1 as GetItemsList.
            if (itemsGroupId == 1)
            {
                itemsGroupId = -1;
            }


            return storeItemsRepo.GetAll()
                                        .Where(item => item.GroupID == itemsGroupId && item.Deleted != -1).ToList();
        }


        public OperationStatus SaveSettings(StoreConfiguration conf)
        {
            OperationStatus opStatus = new OperationStatus();

            // In lot mode a negative UnavailableQuantity is rejected before any setting is
            // changed.
            if (WarehouseProConfiguration.IsInLotMode && conf.UnavailableQuantity < 0)
            {
                opStatus.Message = Resources.Dictionary.strAlertLotUnavailableQuantity;
                opStatus.Status = false;

                return opStatus;
            }

            try
            {
                // The settings are applied first. DefaultCurrency is then looked up from the new
                // DefaultCurrencyID and becomes null if no currency has that ID. Only after both
                // steps is the configuration saved.
                StoreConfiguration.Configuration.SetSettings(conf);
                StoreConfiguration.Configuration.DefaultCurrency = currenciesRepo.FindBy(x => x.ID == conf.DefaultCurrencyID).Select(x => x.Currency).FirstOrDefault();
                StoreConfiguration.Configuration.SaveConfiguration();

                opStatus.Message = Resources.Dictionary.strAlertSettingsStoredSuccessfully;
                opStatus.Status = true;
            }
            catch (Exception ex)
            {
                // Any failure while applying, looking up or saving is logged and reported as a
                // false status instead of being thrown.
                ErrorReport.LogError(ex);
                opStatus.Message = Resources.Dictionary.strAlertSettingsError;
                opStatus.Status = false;
            }

            return opStatus;
        }

        public WarehouseProLot GetLotDetails(string option1, string option2, int itemID)
        {
            // The good ID is passed as a SQL parameter, not joined into the query text.
            string sqlQuery = @"SELECT * FROM Lots INNER JOIN Store ON Lots.ID = Store.LotID WHERE Store.GoodID = @GoodID";
            List<WarehouseProLot> itemLots = wpStoreRepo.RunQuery<WarehouseProLot>(sqlQuery, new SqlParameter("GoodID", itemID)).ToList();
            if (itemLots.Any())
            {
                // Prefers the lot whose SerialNo and Location both match the two options.
                // Otherwise the item's first lot is returned, and null when the item has no lots
                // at all.
                List<WarehouseProLot> selectedLot = itemLots.Where(x => x.SerialNo == option1 && x.Location == option2).ToList();
                return selectedLot.Any() ? selectedLot.First() : itemLots.First();
            }

            return null;
        }

        public object GetItemOptions(int itemID)
        {
            // Only store rows with a positive Qtty count, so the options offered are lots that are
            // in stock.
            string sqlQuery = @"SELECT * FROM Lots INNER JOIN Store ON Lots.ID = Store.LotID WHERE Store.GoodID = @GoodID AND Qtty > 0";
            List<WarehouseProLot> itemLots = wpStoreRepo.RunQuery<WarehouseProLot>(sqlQuery, new SqlParameter("GoodID", itemID)).ToList();

            // Groups by serial number and lists each serial's locations. For example, lots (S1,A),
            // (S1,B) and (S2,A) give S1:[A,B] and S2:[A].
            var lotsSerialNo =
                (from lots in itemLots
                 group lots by lots.SerialNo into lotsGroup
                 select lotsGroup)
                .Select(lotGroup => new
                {
                    Key = lotGroup.Key,
                    Locations = lotGroup.Select(lot => lot.Location)
                }).ToArray();


            // Groups the same data the other way round: A:[S1,S2] and B:[S1].
            var lotsLocation =
                (from lots in itemLots
                 group lots by lots.Location into lotsGroup
                 select lotsGroup)
                .Select(lotGroup => new
                {
                    Key = lotGroup.Key,
                    SerialNumbers = lotGroup.Select(lot => lot.SerialNo)
                }).ToArray();

            return new
            {
                lotsSerialNoes = lotsSerialNo,
                lotsLocations = lotsLocation
            };
        }



        private class LotDetails
        {
            public int LotID { get; set; }
            public string LotName { get; set; }
        }

        public StoreItemReference GetStoreItemReference(int itemId)
        {

            // Returns null when the item has no reference row.
            return storeItemsRefRepo.FindBy(x => x.ItemID == itemId, "StoreItem").FirstOrDefault();
        }

        public StoreItemReference GetFirstStoreItemReference()
        {
            // Returns the reference with the lowest ItemID, or null when there are none.
            return storeItemsRefRepo.FindBy(x => true, "StoreItem").OrderBy(x => x.ItemID).FirstOrDefault();
        }

        public bool UpdateStoreItemReference(StoreItemReference itemRef, ItemForCourierParams prms)
        {
            // First() throws if no reference row exists for the item, so AddStoreItemReference
            // must have created one before this is called.
            StoreItemReference dbItemRef = storeItemsRefRepo.FindBy(x => x.ItemID == itemRef.ItemID).First();

            dbItemRef.IsVisible = itemRef.IsVisible;
            dbItemRef.HtmlDescription = itemRef.HtmlDescription;
            dbItemRef.SeoLink = itemRef.SeoLink;
            dbItemRef.SeoKeywords = itemRef.SeoKeywords;
            dbItemRef.SeoDescription = itemRef.SeoDescription;

            // Courier parameters are applied to the tracked row before the single Save below, so
            // all changes are saved together.
            dbItemRef.UpdateCourierParams(prms);

            return storeItemsRefRepo.Save();
        }

        public StoreItemReference AddStoreItemReference(int itemId)
        {
            // New references start visible and deliverable with an empty HTML description, so the
            // item shows its plain Description until one is set.
            var dbItemRef = new StoreItemReference { HtmlDescription = "", IsVisible = true, ItemID = itemId, IsDeliverable = true };

            storeItemsRefRepo.Add(dbItemRef);

            var saveRes = storeItemsRefRepo.Save();

            if (saveRes == true)
            {
                // Read back after saving so the returned object is the stored row, loaded the same
                // way as GetStoreItemReference.
                return storeItemsRefRepo.FindBy(x => x.ItemID == itemId, "StoreItem").First();
            }

            return null;
        }

        /// <summary>
        /// Validate the quantity for each item in the sc
        /// </summary>
        public OperationStatus ValidateMinQtty(ShoppingCart cart)
        {
            // Starts as valid; each item below the configured UnavailableQuantity adds its name
            // and sets Status to false.
            OperationStatus opStatus = new OperationStatus() { Status = true };

            List<StoreItem> items = GetItemsQtty(cart);

            foreach (ShoppingCartItem cartItem in cart.Items)
            {
                StoreItem storeItem = items.Find(x => x.ID == cartItem.WarehouseProItem.ID);
                // For example, with UnavailableQuantity 1 and an item with 0 in stock, the Message
                // becomes "Name; ". Names of further short items are appended in cart order.
                if (storeItem.StoreQtty < StoreConfiguration.Configuration.UnavailableQuantity)
                {
                    opStatus.Message += storeItem.Name + "; ";
                    opStatus.Status = false;
                }
            }
            return opStatus;
        }
        #endregion

    }


}
