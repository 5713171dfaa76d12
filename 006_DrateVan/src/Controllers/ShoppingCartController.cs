using System.Web.Mvc;
using DrateVan.Infrastructure.Services;

namespace DrateVan.Controllers
{
    /// <summary>
    /// The cart of ShoppingCartService: show it, add an item (from a lot chosen by its serial
    /// number and location), change or remove a row, and the checkout form that posts the order
    /// to Orders/SaveOrder.
    /// </summary>
    public class ShoppingCartController : LocalizationController
    {
        private IShoppingCartService scService;
        private IStoreService storeService;
        private IAccountsService accountsService;

        public ShoppingCartController(IShoppingCartService _scService, IStoreService _storeService, IAccountsService _accountsService)
        {
            scService = _scService;
            storeService = _storeService;
            accountsService = _accountsService;
        }

        public ActionResult Index()
        {
            return View(scService.GetShoppingCart());
        }

        [HttpPost]
        public ActionResult AddToCart(int itemID, int qtty = 1, string option1 = "", string option2 = "")
        {
            var item = storeService.GetSingleItem(itemID, accountsService.GetPriceGroup());
            if (item == null)
            {
                return HttpNotFound();
            }
            scService.AddToCart(qtty, item, storeService.GetLotDetails(option1, option2, itemID));
            return RedirectToAction("Index");
        }

        [HttpPost]
        public ActionResult UpdateCartItem(int itemID, int qtty)
        {
            scService.UpdateCartItem(itemID, qtty);
            return RedirectToAction("Index");
        }

        [HttpPost]
        public ActionResult RemoveCartItem(int itemID)
        {
            scService.RemoveCartItem(itemID);
            return RedirectToAction("Index");
        }

        [Authorize]
        public ActionResult Checkout()
        {
            return View(scService.GetShoppingCart(User.Identity.Name));
        }
    }
}
