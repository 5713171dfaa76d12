/*
 * Declares menu management: listing a menu's items (menuID defaults to 0), importing items into a
 * menu, adding, editing, removing, hiding and repositioning entries, and validating a product
 * category by items-group ID.
 */
namespace DrateVan.Infrastructure.Services
{
    using System.Collections.Generic;
    using Telbebex.Common;
    using DrateVan.Models;
    using DrateVan.Models.Menu;
    using System.Web.Hosting;
    using DrateVan.Infrastructure.Discounts;
    using DrateVan.Models.WarehousePro;
    using System.Data.Entity;

    public interface IMenuService
    {
        List<Models.Menu.StoreMenuItem> GetMenuItems(int menuID = 0);

        void ImportMenuItems(int menuID);

        int AddMenuItem(Models.Menu.StoreMenuItem item);

        bool EditMenuItem(Models.Menu.StoreMenuItem item);

        bool RemoveMenuItem(int menuItemID);

        bool HideMenuItems(int[] menuItems);

        /// <summary>
        /// Takes a long ID, while HideMenuItems and the other members use int IDs.
        /// </summary>
        bool HideMenuItem(long menuItemID);

        bool UpdateMenuItemPosition(int menuItemID, int oldPosition, int newPosition);

        bool ValidateProductCategory(int itemsGroupID);
    }
}
