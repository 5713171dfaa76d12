/*
 * Maps SEO link texts to group or item ids through ISeoService and renders them with
 * StoreController's static view builders. The pages and their 404s are therefore the same as the
 * catalog's own actions. The controller also serves and saves each store page's widget layout as
 * JSON through ILayoutService.
 */
using System.Web.Mvc;
using System.Web.Script.Serialization;
using DrateVan.Infrastructure.Services;

namespace DrateVan.Controllers
{
    /// <summary>
    /// The store's SEO addresses: a group by its link text ("/{seoLink}", and the menu's
    /// "/Layout/Category/?groupID="), an item by its link ("/_/{seoLink}"); and the widget layout
    /// of the store pages.
    /// </summary>
    public class LayoutController : LocalizationController
    {
        private IStoreService storeService;
        private IAccountsService accountsService;
        private IMediaService mediaService;
        private ISeoService seoService;
        private IReportsService reportsService;
        private ILayoutService layoutService;

        public LayoutController(IStoreService _storeService, IAccountsService _accountsService, IMediaService _mediaService,
            ISeoService _seoService, IReportsService _reportsService, ILayoutService _layoutService)
        {
            storeService = _storeService;
            accountsService = _accountsService;
            mediaService = _mediaService;
            seoService = _seoService;
            reportsService = _reportsService;
            layoutService = _layoutService;
        }

        public ActionResult Category(int groupID = -1)
        {
            // Passes neither a sort column nor search text, unlike StoreController.Category.
            return StoreController.CategoryView(this, storeService, accountsService, mediaService, seoService, groupID, null, null);
        }

        public ActionResult CategoryBySeoLink(string seoLink)
        {
            var groupID = seoService.GetItemsGroupIDBySeoLink(seoLink);
            // -1 is what the lookup returns for an unknown link, which is answered with 404 before
            // any view is built.
            if (groupID == -1)
            {
                return HttpNotFound();
            }
            return StoreController.CategoryView(this, storeService, accountsService, mediaService, seoService, groupID, null, null);
        }

        public ActionResult ItemBySeoLink(string seoLink)
        {
            var itemID = seoService.GetItemIDBySeoLink(seoLink);
            if (itemID == -1)
            {
                return HttpNotFound();
            }
            return StoreController.ItemView(this, storeService, accountsService, mediaService, reportsService, itemID);
        }

        /// <summary>
        /// The response is marked no-store and cached for at most a second per pageID, so a layout
        /// saved a moment ago is served at once.
        /// </summary>
        [OutputCache(NoStore = true, Duration = 1, VaryByParam = "*")]
        public string GetLayout(int pageID)
        {
            return new JavaScriptSerializer().Serialize(layoutService.GetLayout(pageID));
        }

        [HttpPost]
        [ValidateInput(false)]
        [Authorize(Roles = "Administrator")]
        public bool SaveLayout(string json, int pageID)
        {
            // MVC writes a bool return value as the text "True" or "False".
            return layoutService.SaveLayout(json, pageID);
        }
    }
}
