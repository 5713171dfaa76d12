/*
 * Declares SEO operations for item groups and items: reading and saving group meta data, resolving
 * SEO links to group or item IDs, parsing item descriptions from JSON, and static content.
 */
namespace DrateVan.Infrastructure.Services
{
	using System.Web;
	using DrateVan.Models;
	using DrateVan.Models.Common;
	using DrateVan.Models.WarehousePro;
	using DrateVan.Models.Menu;
	using DrateVan.Models.ViewModels;
	using WebMatrix.WebData;

    public interface ISeoService
    {
        SEOMetaTags GetItemsGroupSEOData(int groupID);
        string ParseItemDescription(string jsonData);
        int GetItemsGroupIDBySeoLink(string link);
        int GetItemIDBySeoLink(string link);
        StoreMenuItem GetSeoByItemsGroupID(int selectedGroupID);
        string GetStaticContent();
        bool SaveItemsGroupsSEO(StoreMenuItem model);
    }  
}
