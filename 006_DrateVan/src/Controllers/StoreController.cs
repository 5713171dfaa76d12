/*
 * Serves the catalog: a group's item list and a single item card, both at the price group that
 * accountsService gives the current customer. CategoryView and ItemView are internal and static so
 * that LayoutController can build the same pages. They fill the calling controller's ViewData and
 * return a ViewResult with a full view path, so the Store views are found whichever controller
 * calls. The Item and GetItemProfile actions lead to the same card.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;
using DrateVan.Infrastructure.Services;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Controllers
{
    /// <summary>
    /// The catalog: a group's items ("Category/{groupID}") and one item ("Item/{itemID}", and the
    /// product page "ProductPage/{itemID}" that the QR codes point at), at the customer's prices.
    /// </summary>
    public class StoreController : LocalizationController
    {
        private IStoreService storeService;
        private IAccountsService accountsService;
        private IMediaService mediaService;
        private ISeoService seoService;
        private IReportsService reportsService;

        public StoreController(IStoreService _storeService, IAccountsService _accountsService, IMediaService _mediaService,
            ISeoService _seoService, IReportsService _reportsService)
        {
            storeService = _storeService;
            accountsService = _accountsService;
            mediaService = _mediaService;
            seoService = _seoService;
            reportsService = _reportsService;
        }

        /// <summary>The group's items with their galleries and the group's meta tags, as the Category view shows them.</summary>
        internal static ViewResult CategoryView(Controller controller, IStoreService storeService, IAccountsService accountsService,
            IMediaService mediaService, ISeoService seoService, int groupID, string sortColumn, string searchText)
        {
            // ToList gathers the items once, so each item whose gallery is set up below is the
            // same object the view receives.
            List<StoreItem> items = storeService.GetItemsList(groupID, sortColumn, accountsService.GetPriceGroup(), searchText).ToList();
            foreach (var item in items)
            {
                mediaService.InitializeItemGallery(item);
            }
            controller.ViewBag.Seo = seoService.GetItemsGroupSEOData(groupID);
            controller.ViewBag.GroupID = groupID;
            controller.ViewData.Model = items;
            // The full view path is needed because LayoutController's default view folder would
            // not hold the Category view. The controller's ViewData is passed so that ViewBag.Seo
            // and GroupID go with the model.
            return new ViewResult { ViewName = "~/Views/Store/Category.cshtml", ViewData = controller.ViewData, TempData = controller.TempData };
        }

        /// <summary>The item's card, counted in the item statistics; a hidden or unknown item is 404.</summary>
        internal static ActionResult ItemView(Controller controller, IStoreService storeService, IAccountsService accountsService,
            IMediaService mediaService, IReportsService reportsService, int itemID)
        {
            var item = storeService.GetSingleItem(itemID, accountsService.GetPriceGroup());
            if (item == null)
            {
                // A missing item returns 404 before tracking, so only items that exist are
                // counted.
                return new HttpNotFoundResult();
            }
            mediaService.InitializeItemGallery(item);
            // Each successful view of the card is recorded for the item statistics.
            reportsService.TrackItem(itemID);
            controller.ViewData.Model = item;
            return new ViewResult { ViewName = "~/Views/Store/Item.cshtml", ViewData = controller.ViewData, TempData = controller.TempData };
        }

        public ActionResult Category(int groupID = -1, string sortColumn = null, string searchText = null)
        {
            return CategoryView(this, storeService, accountsService, mediaService, seoService, groupID, sortColumn, searchText);
        }

        public ActionResult Item(int itemID)
        {
            return ItemView(this, storeService, accountsService, mediaService, reportsService, itemID);
        }

        /// <summary>
        /// Another action name for the same item card, with the same 404 and tracking.
        /// </summary>
        public ActionResult GetItemProfile(int itemID)
        {
            return ItemView(this, storeService, accountsService, mediaService, reportsService, itemID);
        }
    }
}
