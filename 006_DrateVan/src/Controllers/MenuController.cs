/*
 * Manages store menu items for logged-in users, with only GetMenuItems open to anonymous callers.
 * Each action forwards to IMenuService. The controller adds the dropdown lists for the create and
 * edit forms, reports outcomes through TempData and redirects back to the MenuItems list. Several
 * actions return raw bool, int or JSON string results for script callers instead of views.
 */
using DrateVan.Infrastructure.Services;
using DrateVan.Models.Menu;
using DrateVan.Models.WarehousePro;
using System.Collections.Generic;
using System.Web;
using System.Web.Mvc;
using System.Web.Script.Serialization;

namespace DrateVan.Controllers
{
    [Authorize]
    public class MenuController : LocalizationController
    {
        IMenuService menuService;
        IStoreService storeService;
        INomenclaturesService nomenclaturesService;

        public MenuController(IMenuService _menuService, IStoreService _storeService, INomenclaturesService _nomenclaturesService)
        {
            menuService = _menuService;
            storeService = _storeService;
            nomenclaturesService = _nomenclaturesService;
        }

        /// <summary>
        /// VaryByParam * caches each menuID separately for one second, and NoStore asks clients and
        /// proxies not to keep a copy.
        /// </summary>
        [OutputCache(Duration = 1, VaryByParam = "*", NoStore = true)]
        [AllowAnonymous]
        public string GetMenuItems(int menuID)
        {
            List<StoreMenuItem> menuItems = menuService.GetMenuItems(menuID);
            return serializer.Serialize(menuItems);
        }

        public void ImportMenuItems(int menuID)
        {
            menuService.ImportMenuItems(menuID);
        }

        #region MenuItems Actions

        private List<SelectListItem> InitializeMenuItemsList()
        {
            List<SelectListItem> parentMenuItemsList = new List<SelectListItem>();
            // The blank first entry with value -1 lets the form submit no parent; the remaining
            // entries are the items returned for menu 0, keyed by ID.
            parentMenuItemsList.Add(new SelectListItem() { Text = "", Value = "-1" });

            List<StoreMenuItem> menuItems = menuService.GetMenuItems(0);
            foreach (var item in menuItems)
            {
                parentMenuItemsList.Add(new SelectListItem() { Text = item.Text, Value = item.ID.ToString() });
            }

            return parentMenuItemsList;
        }

        private List<SelectListItem> InitializeItemGroupsList()
        {
            List<SelectListItem> itemGroupsList = new List<SelectListItem>();
            // Same shape as the menu list: a blank -1 entry first, then one entry per item group
            // keyed by its ID.
            itemGroupsList.Add(new SelectListItem() { Text = "", Value = "-1" });

            foreach (var item in nomenclaturesService.ItemGroupsList)
            {
                itemGroupsList.Add(new SelectListItem() { Text = item.Name, Value = item.ID.ToString() });
            }

            return itemGroupsList;
        }

        public ActionResult MenuItems()
        {
            return View("MenuItems", menuService.GetMenuItems(0));
        }

        public ActionResult CreateMenuItem()
        {
            ViewData["ItemGroups"] = InitializeItemGroupsList();
            ViewData["MenuItemsList"] = InitializeMenuItemsList();
            return View();
        }

        [HttpPost]
        public ActionResult CreateMenuItem(StoreMenuItem menuItem)
        {
            // AddMenuItem signals failure with -1, and any other value counts as success.
            if (menuService.AddMenuItem(menuItem) != -1)
            {
                TempData["message"] = Resources.Dictionary.strAlertDataStoredSuccessfully;
            }
            else
            {
                TempData["message"] = Resources.Dictionary.strAlertDataStoreError;
            }

            return RedirectToAction("MenuItems");
        }

        public int CreateMenuItemAsync(StoreMenuItem menuItem)
        {
            // Returns the AddMenuItem result unchanged, so a script caller sees -1 on failure.
            return menuService.AddMenuItem(menuItem);
        }

        public ActionResult EditMenuItem(int menuItemID)
        {
            // Find returns null when no item with that ID is in the list, and the view then
            // receives a null model.
            StoreMenuItem editMenuItem = menuService.GetMenuItems(0).Find(x => x.ID == menuItemID);

            ViewData["MenuItemsList"] = InitializeMenuItemsList();
            ViewData["ItemGroups"] = InitializeItemGroupsList();

            return View(editMenuItem);
        }

        [HttpPost]
        public bool EditMenuItemAsync(StoreMenuItem menuItem)
        {
            return menuService.EditMenuItem(menuItem);
        }

        public ActionResult RemoveMenuItem(int menuItemID)
        {
            if (menuService.RemoveMenuItem(menuItemID))
            {
                TempData["message"] = Resources.Dictionary.strAlertDeleteSuccessful;
            }
            else
            {
                TempData["message"] = Resources.Dictionary.strAlertDeleteError;
            }

            return RedirectToAction("MenuItems");
        }

        public ActionResult HideMenuItems(string hideMenuItemListJson)
        {
            JavaScriptSerializer ser = new JavaScriptSerializer();
            // Expects a JSON array of integers such as [3,7]; the reply is the JSON string
            // success, and GET requests are allowed to receive it.
            var hideMenuItemList = ser.Deserialize<int[]>(hideMenuItemListJson);

            menuService.HideMenuItems(hideMenuItemList);

            return Json("success", JsonRequestBehavior.AllowGet);
        }

        [HttpPost]
        public bool HideMenuItem(long menuItemID)
        {
            return menuService.HideMenuItem(menuItemID);
        }

        [HttpPost]
        public bool UpdateMenuItemPosition(int menuItemID, int oldPosition, int newPosition)
        {
            return menuService.UpdateMenuItemPosition(menuItemID, oldPosition, newPosition);
        }

        #endregion

    }
}
