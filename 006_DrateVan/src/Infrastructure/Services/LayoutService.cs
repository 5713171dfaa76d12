using System.Linq;
using System.Web.Script.Serialization;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Layout;
using DrateVan.Models.ViewModels;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>The widget layout of a store page, kept as the page's JSON (StorePages.Json).</summary>
    public class LayoutService : ILayoutService
    {
        private IGenericRepository<StorePage> storePages;

        public LayoutService(IGenericRepository<StorePage> _storePages)
        {
            storePages = _storePages;
        }

        /// <summary>The page's layout; a page never saved gives an empty layout.</summary>
        public PageViewModel GetLayout(int pageID)
        {
            var page = storePages.FindBy(x => x.ID == pageID).FirstOrDefault();
            var layout = page == null || string.IsNullOrEmpty(page.Json)
                ? new PageViewModel()
                : new JavaScriptSerializer().Deserialize<PageViewModel>(page.Json);
            layout.ID = pageID;
            return layout;
        }

        /// <summary>Stores the JSON if it reads as a page layout.</summary>
        public bool SaveLayout(string json, int pageID)
        {
            try
            {
                new JavaScriptSerializer().Deserialize<PageViewModel>(json);
            }
            catch (System.ArgumentException)
            {
                return false;
            }

            var page = storePages.FindBy(x => x.ID == pageID).FirstOrDefault();
            if (page == null)
            {
                storePages.Add(new StorePage { ID = pageID, Json = json });
            }
            else
            {
                page.Json = json;
            }
            return storePages.Save();
        }
    }
}
