/*
 * Keeps a store's navigation menu items in a generic repository. It builds them from warehouse
 * item groups and maintains their order, links and visibility. GetMenuItems first imports menu
 * group 1 when the repository is empty. It then returns either a flat list of every item sorted by
 * text, or a tree for one menu group. ImportMenuItems rebuilds a group from item-group codes,
 * where each extra three characters of code adds one level. Add and edit derive SeoLink and
 * WHPGroupID from the Link text, and most mutators return the result of the repository's Save.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Menu;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Infrastructure.Services
{
    public class MenuService : IMenuService
    {
        private IGenericRepository<StoreMenuItem> storeMenuItemsRepo;
        private IGenericRepository<WarehouseProItemsGroup> warehouseProItemsGroupsRepo;

        public MenuService(
            IGenericRepository<StoreMenuItem> _storeMenuItemsRepo,
            IGenericRepository<WarehouseProItemsGroup> _warehouseProItemsGroupsRepo)
        {
            this.storeMenuItemsRepo = _storeMenuItemsRepo;
            this.warehouseProItemsGroupsRepo = _warehouseProItemsGroupsRepo;
        }

        #region [ Helpers ]

        /// <summary>
        /// Finds the children of currentRootID, recursively attaches each child's own subtree to
        /// StoreMenuChild, and returns them ordered by Position. A node with no children gets null,
        /// not an empty list.
        /// </summary>
        private List<StoreMenuItem> InitializeMenuTreeHelper(int currentRootID, List<StoreMenuItem> menuItemsList)
        {
            var children = menuItemsList.Where(x => x.ParentID == currentRootID).ToList();

            if (children.Count > 0)
            {
                foreach (var child in children)
                {
                    child.StoreMenuChild = InitializeMenuTreeHelper(child.ID, menuItemsList);
                }

                return children.OrderBy(x => x.Position).ToList();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Each item is saved at once so its generated ID exists before longer codes look it up as
        /// their parent. Position starts at 0; ImportMenuItems renumbers menu group 1 afterwards.
        /// </summary>
        private void ImportMenuItemHelper(int parentID, string code, string title, int groupID, int menuID)
        {
            var item = new StoreMenuItem()
            {
                Title = title,
                Code = code,
                Text = title,
                Link = "#/GroupId/" + groupID,
                SeoLink = "/Layout/Category/?groupID=" + groupID,
                SeoLinkAsText = SeoBuilder.EncodeSeoLink(title),
                SeoKeywords = SeoBuilder.GenerateKeywords(title),
                SeoDescription = title,
                ParentID = parentID,
                Position = 0,
                Target = false,
                IsVisible = true,
                MenuGroupID = menuID,
                WHPGroupID = groupID,
            };

            storeMenuItemsRepo.Add(item);
            storeMenuItemsRepo.Save();
        }

        private string GetSeoLink(string link)
        {
            // Uses the first slash followed by digits anywhere in the link, e.g. "#/GroupId/42"
            // gives "/Layout/Category/?groupID=42". A link with no such digits yields null.
            Match m = Regex.Match(link, @"\/(\d+)");
            if (m.Success)
            {
                return "/Layout/Category/?groupID=" + m.Groups[1].Value;
            }
            return null;
        }

        private int GetWHPGroupID(string link)
        {
            int groupID = -1;
            // Takes the text after the last slash, e.g. "#/GroupId/42" gives "42". With no slash,
            // LastIndexOf returns -1 and the whole link is used.
            var groupIDAsText = link.Substring(link.LastIndexOf("/") + 1);

            // TryParse writes 0 when parsing fails, so a non-numeric tail yields 0 rather than the
            // initial -1.
            int.TryParse(groupIDAsText, out groupID);
            return groupID;
        }

        #endregion

        #region [ IMenuService implementation ]

        public List<StoreMenuItem> GetMenuItems(int menuID = 0)
        {
            // An empty repository is seeded from menu group 1 before anything is read.
            if (storeMenuItemsRepo.GetAll().Count() == 0)
            {
                ImportMenuItems(1);
            }

            // A menuID of 0 selects the flat list of all groups instead of a tree.
            if (menuID == 0)
            {
                var menuItemsList = storeMenuItemsRepo.GetAll().ToList();
                menuItemsList = menuItemsList.OrderBy(x => x.Text).ToList();

                foreach (var item in menuItemsList)
                {
                    // One lookup per item fills ParentText. Roots, whose ParentID is -1, find no
                    // parent and keep their current ParentText.
                    StoreMenuItem sourceItem = storeMenuItemsRepo.FindBy(x => x.ID == item.ParentID).FirstOrDefault();
                    if (sourceItem != null)
                    {
                        item.ParentText = sourceItem.Text;
                    }
                }

                return menuItemsList;
            }

            var allItems = storeMenuItemsRepo.FindBy(x => x.MenuGroupID == menuID).ToList();

            // Roots are marked by ParentID -1; only the non-root items are searched when building
            // subtrees.
            var rootItems = allItems.Where(x => x.ParentID == -1).ToList();
            var childItems = allItems.Where(x => x.ParentID != -1).ToList();

            foreach (var item in rootItems)
            {
                item.StoreMenuChild = InitializeMenuTreeHelper(item.ID, childItems);
            }

            return rootItems.OrderBy(x => x.Position).ToList();
        } 

        public void ImportMenuItems(int menuID)
        {
            // The group's existing items are deleted and saved first, so parent lookups by code
            // cannot match old rows.
            var menuItems = storeMenuItemsRepo.FindBy(x => x.MenuGroupID == menuID).ToList();
            foreach (var item in menuItems)
            {
                storeMenuItemsRepo.Delete(item);
            }
            storeMenuItemsRepo.Save();

            // Ordering by code length imports parents before children, e.g. "001" before "001002".
            // Groups coded "-1" are excluded.
            var allProdCategories = warehouseProItemsGroupsRepo.FindBy(x => x.Code != "-1").OrderBy(x => x.Code.Length);

            foreach (var prodCategory in allProdCategories)
            {
                if (prodCategory.Code.Length <= 3)
                {
                    ImportMenuItemHelper(-1, prodCategory.Code, prodCategory.Name, prodCategory.ID, menuID);
                }
                else
                {
                    // Dropping the last three characters gives the parent's code. If no parent
                    // item exists, the group is skipped, and so are all its descendants.
                    var parentMenuCode = prodCategory.Code.Substring(0, prodCategory.Code.Length - 3);
                    // The parent is matched by code within the menu group being imported.
                    var parentMenuItem = storeMenuItemsRepo.FindBy(x => x.Code == parentMenuCode && x.MenuGroupID == menuID).FirstOrDefault();
                    if (parentMenuItem != null)
                    {
                        ImportMenuItemHelper(parentMenuItem.ID, prodCategory.Code, prodCategory.Name, prodCategory.ID, menuID);
                    }
                }
            }

            // Numbers every group 1 item 1, 2, 3… by code length and then text, as one sequence
            // across all levels rather than per parent.
            var allItems = storeMenuItemsRepo.FindBy(x => x.MenuGroupID == 1).OrderBy(x => x.Code.Length).ThenBy(x => x.Text);
            int position = 1;
            foreach (var item in allItems)
            {
                item.Position = position++;
            }

            storeMenuItemsRepo.Save();
        }

        public int AddMenuItem(StoreMenuItem item)
        {
            // Siblings are items sharing the ParentID in any menu group. The new item takes their
            // highest Position plus one, or 1 if it has no siblings.
            var samePositionItems = storeMenuItemsRepo.FindBy(x => x.ParentID == item.ParentID);
            if (samePositionItems.Any())
            {
                item.Position = samePositionItems.Max(x => x.Position) + 1;
            }
            else
            {
                item.Position = 1;
            }

            item.Title = item.Text;
            item.SeoLink = GetSeoLink(item.Link);
            item.WHPGroupID = GetWHPGroupID(item.Link);

            storeMenuItemsRepo.Add(item);

            if (storeMenuItemsRepo.Save())
            {
                // After a successful save, the highest ID in the repository is returned as the new
                // item's ID; -1 means the save failed.
                return storeMenuItemsRepo.GetAll().Max(x => x.ID);
            }

            return -1;
        }
        
        public bool EditMenuItem(StoreMenuItem item)
        {
            // If no item has this ID, nothing changes, but Save still runs and its result is
            // returned.
            StoreMenuItem sourceItem = storeMenuItemsRepo.FindBy(x => x.ID == item.ID).FirstOrDefault();
            if (sourceItem != null)
            {
                sourceItem.Title = item.Text;
                sourceItem.Text = item.Text;
                sourceItem.Link = item.Link;
                sourceItem.SeoLink = GetSeoLink(item.Link);
                sourceItem.WHPGroupID = GetWHPGroupID(item.Link);
            }

            return storeMenuItemsRepo.Save();
        }

        public bool RemoveMenuItem(int menuItemID)
        {
            // First throws InvalidOperationException when no item has this ID.
            var item = storeMenuItemsRepo.FindBy(x => x.ID == menuItemID).First();

            storeMenuItemsRepo.Delete(item);

            return storeMenuItemsRepo.Save();
        }      

        public bool HideMenuItems(int[] menuItemsHide)
        {
            // Listed IDs are hidden and every other item, in all groups, is made visible. An empty
            // array therefore shows everything.
            var itemsToHide = storeMenuItemsRepo.FindBy(x => menuItemsHide.Contains(x.ID)).ToList();
            foreach (var item in itemsToHide)
            {
                item.IsVisible = false;
            }

            var itemsToShow = storeMenuItemsRepo.FindBy(x => !menuItemsHide.Contains(x.ID));
            foreach (var item in itemsToShow)
            {
                item.IsVisible = true;
            }

            return storeMenuItemsRepo.Save();
        }

        public bool HideMenuItem(long menuItemID)
        {
            // A missing ID changes nothing, but Save's result is still returned.
            StoreMenuItem sourceItem = storeMenuItemsRepo.FindBy(x => x.ID == menuItemID).FirstOrDefault();
            if (sourceItem != null)
            {
                sourceItem.IsVisible = false;
            }

            return storeMenuItemsRepo.Save();
        }

        public bool UpdateMenuItemPosition(int menuItemID, int oldPosition, int newPosition)
        {
            var source = storeMenuItemsRepo.FindBy(x => x.ID == menuItemID).FirstOrDefault();
            var requiredPosition = -1;
            if (source != null)
            {
                // Shifts the item by the drag distance, e.g. current 5, old 2, new 4 gives 7. If
                // the item is missing, requiredPosition stays -1.
                requiredPosition = source.Position + newPosition - oldPosition;
                source.Position = requiredPosition;
            }

            var everythingElse = storeMenuItemsRepo.FindBy(x => x.ID != menuItemID && x.MenuGroupID == 1).OrderBy(x => x.Position).ToList();
            int i = 1;
            int ord = 1;
            // The other group 1 items are renumbered from 1 in their current order, skipping the
            // slot at requiredPosition. With four others and requiredPosition 2 they become 1, 3,
            // 4, 5. When requiredPosition is -1 or past the end, no gap is left.
            while (i <= everythingElse.Count())
            {
                if (i == requiredPosition)
                {
                    ord++;
                }

                everythingElse[i - 1].Position = ord;
                i++;
                ord++;
            }

            return storeMenuItemsRepo.Save();
        }

        public bool ValidateProductCategory(int itemsGroupID)
        {
            // Group IDs -1 and 1 are always accepted. Any other group needs at least one visible
            // menu item linked to it.
            if (itemsGroupID == -1 || itemsGroupID == 1)
            {
                return true;
            }

            return storeMenuItemsRepo.FindBy(x => x.WHPGroupID == itemsGroupID && x.IsVisible == true).Any();
        }

        #endregion
    }
}
