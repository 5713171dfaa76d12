/*
 * Removes the Web Forms view engine from the global MVC view engine collection if one is
 * registered, leaving the other engines in place.
 */
using System.Linq;
using System.Web.Mvc;

namespace DrateVan.App_Start
{
    public  class ViewEngineConfig
    {
        public static void RemoveWebFormsViewEngine()
        {
            var viewEngines = ViewEngines.Engines;
            var webFormsEngine = viewEngines.OfType<WebFormViewEngine>().FirstOrDefault();
            if (webFormsEngine != null)
            {
                viewEngines.Remove(webFormsEngine);
            }
        }
    }
}
