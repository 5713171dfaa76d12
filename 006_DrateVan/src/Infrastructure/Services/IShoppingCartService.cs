/*
 * Declares shopping cart handling: fetching a cart (userName defaults to empty) and replacing it,
 * adding an item with its lot and quantity, and updating or removing an entry by item ID. It also
 * covers releasing the cart and recalculating its prices for a given price group.
 */
namespace DrateVan.Infrastructure.Services
{
	using System.Runtime.Serialization.Json;
	using Telbebex.Common;
	using DrateVan.Models;
	using DrateVan.Models.WarehousePro;
    using System.Net.Mail;

    using Telbebex.CommonMail;
	using Telbebex.CommonMail.Models;
	using DrateVan.Infrastructure.Discounts;
	using DrateVan.Infrastructure.Services.Resources;
	using DrateVan.Models.Orders;
	using DrateVan.Models.Shopping_Cart;
	using DrateVan.Models.UserManagement;
	using DrateVan.Models.ViewModels;
	using DrateVan.Resources;
	using WebMatrix.WebData;
	using System.Web;
	using DrateVan.Models.Sync;
	using Newtonsoft.Json;
    using DrateVan.Models.Common;
    using System.Data.SqlTypes;

    public interface IShoppingCartService
    {
        ShoppingCart GetShoppingCart(string userName = "");

        void SetShoppingCart(ShoppingCart cart);

        void AddToCart(int qtty, StoreItem warehouseProItem, WarehouseProLot lot);

        void UpdateCartItem(int itemID, int qtty);

        bool RemoveCartItem(int itemID);

        void ReleaseShoppingCart();

        /// <summary>
        /// Takes the same GoodPriceGroup type that IAccountsService.GetPriceGroup returns for the
        /// signed-in user.
        /// </summary>
        ShoppingCart ReloadShoppingCartPrices(CommonModule.GoodPriceGroup priceGroup);
    }
}
