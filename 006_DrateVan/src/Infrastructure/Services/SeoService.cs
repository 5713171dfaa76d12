/*
 * Supplies SEO meta data for item groups and looks up groups and items by their SEO links.
 * GetItemsGroupSEOData prefers the title, description and keywords stored on the group's
 * StoreMenuItem. Only when both description and keywords are empty does it fall back to
 * GetDefaultItemsGroupSeoData, which derives them from the group name and the names of the group's
 * items. ParseItemDescription turns a JSON array of description points into text separated by HTML
 * line breaks.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using DrateVan.Models.ViewModels;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.WarehousePro;
using DrateVan.Models.Menu;
using DrateVan.Models.Configuration;
using DrateVan.Infrastructure;
using DrateVan.Models.Payments;
using System.ComponentModel;
using System.Text.RegularExpressions;
using System.Web.Script.Serialization;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>
    /// Shape of one element of the JSON array read by ParseItemDescription. The property names are
    /// lowercase to match the JSON keys, and only data is used.
    /// </summary>
    public class ItemDescription
    {
        public long id { get; set; }
        public string name { get; set; }
        public string data { get; set; }
    }

    public class SeoService : ISeoService
    {
        /// <summary>
        /// Upper bound on collected keywords, checked after each token is considered.
        /// </summary>
        private const byte MAX_KEYWORDS = 80;

        IGenericRepository<WarehouseProItemsGroup> warehouseProItemsGroupsRepo;
        IGenericRepository<StoreItem> storeItemsRepo;
        IGenericRepository<StoreItemReference> storeItemsRefRepo;
        IGenericRepository<StoreMenuItem> storeMenuItemsRepo;

        public SeoService(IGenericRepository<WarehouseProItemsGroup> _warehouseProItemsGroupsRepo,
                          IGenericRepository<StoreItem> _storeItemsRepo,
                          IGenericRepository<StoreMenuItem> _storeMenuItemsRepo,
                          IGenericRepository<StoreItemReference> _storeItemsRefRepo)
        {
            this.warehouseProItemsGroupsRepo = _warehouseProItemsGroupsRepo;
            this.storeItemsRepo = _storeItemsRepo;
            this.storeMenuItemsRepo = _storeMenuItemsRepo;
            this.storeItemsRefRepo = _storeItemsRefRepo;
        }

        /// <summary>
        /// Title and Description stay unset when the group does not exist, and Keywords stays unset
        /// when the group has no items.
        /// </summary>
        private SEOMetaTags GetDefaultItemsGroupSeoData(int groupID)
        {
            SEOMetaTags result = new SEOMetaTags();

            var currentGroup = warehouseProItemsGroupsRepo.FindBy(x => x.ID == groupID).FirstOrDefault();

            var citems = storeItemsRepo.FindBy(x => x.GroupID == groupID).ToList();

            List<string> calculatedKeywords = new List<string>();

            //1. add the selected group name
            if (currentGroup != null)
            {
                result.Title = currentGroup.Name;
                result.Description = currentGroup.Name;
            }

            if (citems.Count == 0)
            {
                //no items
                return result;
            }

            //2. extract words from item names
            foreach (var citem in citems)
            {
                string currItemName = citem.Name.ToLower();
                //as BG language is specific - we split with tokens
                //because otherwise we get incorrect results
                string[] currItemNameTokens = currItemName.Split(' ');

                // A token is kept once, and only when it has at least one word character and more
                // than two characters. The names "Red Wooden Chair" and "Red Table" give
                // "red,wooden,chair,table".
                foreach (var currToken in currItemNameTokens)
                {
                    //calculate only alphanumeric tokens
                    if (!calculatedKeywords.Contains(currToken) && 
                        Regex.IsMatch(currToken, @"\w") &&
                        currToken.Length > 2)
                    {
                        calculatedKeywords.Add(currToken);
                    }

                    // Once the count passes MAX_KEYWORDS, the remaining tokens of the current item
                    // are skipped, and the outer loop moves on to the next item.
                    if (calculatedKeywords.Count > MAX_KEYWORDS)
                    {
                        break; //browsers can't read more than 80 keywords
                    }
                }
            }

            //3. set the calculated keywords to the return element
            result.Keywords = String.Join(",", calculatedKeywords.ToArray());

            return result;
        }

        public SEOMetaTags GetItemsGroupSEOData(int groupID)
        {
            var groupMenuItem = storeMenuItemsRepo
                .FindBy(x => x.WHPGroupID == groupID)
                .FirstOrDefault();
            if (groupMenuItem == null)
            {
                // A missing menu item gives empty strings rather than nulls.
                return new SEOMetaTags() { Title = "", Description = "", Keywords = "" };
            }
            else if (String.IsNullOrEmpty(groupMenuItem.SeoDescription) && 
                     String.IsNullOrEmpty(groupMenuItem.SeoKeywords))
            {
                return GetDefaultItemsGroupSeoData(groupID);
            }
            // If only one of description or keywords is set, the stored values are still used,
            // including the empty one.
            return new SEOMetaTags() { Title = groupMenuItem.Title, Description = groupMenuItem.SeoDescription, Keywords = groupMenuItem.SeoKeywords };
        }

        /// <summary>
        /// Invalid JSON makes Deserialize throw, and the input is then returned unchanged. Valid
        /// input yields each point's data prefixed by "&lt;br /&gt;", so points "a" and "b" give
        /// "&lt;br /&gt;a&lt;br /&gt;b". A null or empty array gives an empty string.
        /// </summary>
        public string ParseItemDescription(string jsonData)
        {
            string result = "";
            JavaScriptSerializer ser = new JavaScriptSerializer();
            ItemDescription[] parsedResult;
            try
            {
                parsedResult = ser.Deserialize<ItemDescription[]>(jsonData);
            }
            catch
            {//if taking descr failed we should return the original data
                return jsonData;
            }

            if (parsedResult != null && parsedResult.Length > 0)
            {
                foreach (var item in parsedResult)
                {//go through all description points
                    result += "<br />" + item.data;
                }
            }

            return result;
        }

        public string GetStaticContent()
        {
            return null;
        }

        public int GetItemsGroupIDBySeoLink(string link)
        {
            // The link is compared ignoring case, and -1 signals no match. WHPGroupID.Value throws
            // if the matching menu item has no group ID.
            var grpInfo = storeMenuItemsRepo.FindBy(x => x.SeoLinkAsText.Equals(link, StringComparison.OrdinalIgnoreCase)).FirstOrDefault();
            if (grpInfo != null)
            {
                return grpInfo.WHPGroupID.Value;
            }
            return -1;
        }

        public int GetItemIDBySeoLink(string link)
        {
            // Uses the same case-insensitive match against item references and returns -1 when no
            // reference has this link.
            var itemInfo = storeItemsRefRepo.FindBy(x => x.SeoLink.Equals(link, StringComparison.OrdinalIgnoreCase))
                                            .FirstOrDefault();
            if (itemInfo != null)
            {
                return itemInfo.ItemID;
            }
            return -1;            
        }

        public StoreMenuItem GetSeoByItemsGroupID(int selectedGroupID)
        {
            return storeMenuItemsRepo.FindBy(x => x.WHPGroupID == selectedGroupID).FirstOrDefault();
        }

        public bool SaveItemsGroupsSEO(StoreMenuItem model)
        {
            // The menu item is matched by WHPGroupID, and only the SEO link, keywords and
            // description are copied from the model, so Title and other fields keep their stored
            // values. Returns false without saving when no menu item exists for the group.
            var seoInfo = storeMenuItemsRepo.FindBy(x => x.WHPGroupID == model.WHPGroupID).FirstOrDefault();
            if (seoInfo != null)
            {
                seoInfo.SeoLinkAsText = model.SeoLinkAsText;
                seoInfo.SeoKeywords = model.SeoKeywords;
                seoInfo.SeoDescription = model.SeoDescription;
                return storeMenuItemsRepo.Save();
            }
            return false;
        }
    }
}
