/*
 * Adds HandleErrorAttribute as a global filter, applying MVC error handling to every action.
 */
using System.Web;
using System.Web.Mvc;

namespace DrateVan
{
    public class FilterConfig
    {
        public static void RegisterGlobalFilters(GlobalFilterCollection filters)
        {
            filters.Add(new HandleErrorAttribute());
        }
    }
}
