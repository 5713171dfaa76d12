/*
 * View model for a store item gallery page that holds the item groups and items. It builds the
 * group drop-down and resolves the selected group name and selected item from their IDs. The group
 * with ID 1 appears as -1 in the drop-down, and SelectedGroupName turns -1 back into 1, so both
 * values point to that group.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using DrateVan.Models.WarehousePro;
using System.Web.Mvc;
using DrateVan.Infrastructure;
using Resources;


namespace DrateVan.Models.ViewModels
{
    public class WarehouseProItemGallery
    {
        private const string DEFAULT_IMAGE = "default.png";

        private List<WarehouseProItemsGroup> _warehouseProItemsGroups;
        public List<WarehouseProItemsGroup> WarehouseProItemsGroups
        {
            get
            {
                return _warehouseProItemsGroups;
            }
            set
            {
                _warehouseProItemsGroups = value;
            }
        }
        public string SelectedGroupName
        {
            get
            {
                // Side effect: a -1 in SelectedGroupID is rewritten to 1 here and stays rewritten
                // for later reads.
                SelectedGroupID = (SelectedGroupID == -1) ? 1 : SelectedGroupID;
                var grp = _warehouseProItemsGroups.Find(x => x.ID == SelectedGroupID);
                return grp.Name;
            }
        }
        public List<SelectListItem> cmbGroupsData
        {
            get
            {
                var returnList = new List<SelectListItem>();
                foreach (var wpItemsGroup in _warehouseProItemsGroups)
                {
                    returnList.Add(new SelectListItem
                    {
                        Text = wpItemsGroup.Name,
                        Value = wpItemsGroup.ID.ToString()
                    });
                }

                // Renames the entry for group 1 to -1. If SelectedGroupName already turned -1 into
                // 1, no entry matches below and nothing is selected.
                returnList.Where(x => x.Value == "1").Select(x => x).First().Value = "-1";

                var selectedGroup = returnList.Where(x => x.Value == SelectedGroupID.ToString()).Select(x => x).FirstOrDefault();
                if (selectedGroup != null) selectedGroup.Selected = true;

                return returnList;
            }
        }

        private List<StoreItem> _items;
        public List<StoreItem> Items
        {
            get
            {
                foreach (var item in _items)
                {
                    // A gallery whose only image has a thumbnail ending in default.png, in any
                    // letter case, is emptied. Later reads find it empty and change nothing, and
                    // galleries with two or more images are left alone.
                    if (item.Gallery.Count == 1 && item.Gallery.First().ThumbLink.ToLower().EndsWith(DEFAULT_IMAGE))
                    {
                        item.Gallery.RemoveAt(0);
                    }
                }
                return _items;
            }
            set
            {
                _items = value;
            }
        }

        public int SelectedItemID
        {
            get;
            set;
        }

        public StoreItem SelectedItem
        {
            get
            {
                return Items.Where(x => x.ID == SelectedItemID).Select(x=> x).FirstOrDefault();
            }
        }

        public int SelectedGroupID
        {
            get;
            set;
        }
    }
}
