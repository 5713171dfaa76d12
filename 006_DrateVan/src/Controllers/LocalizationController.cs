using System.Web.Mvc;
using System.Web.Routing;
using System.Web.Script.Serialization;
using DrateVan.Infrastructure;
using DrateVan.Models.DBContext;

namespace DrateVan.Controllers
{
    /// <summary>
    /// Base of the store's controllers: each request runs in the culture of the language that
    /// App.config names, and the actions that answer JSON share one serializer.
    /// </summary>
    public abstract class LocalizationController : Controller
    {
        protected JavaScriptSerializer serializer = new JavaScriptSerializer();

        protected override void Initialize(RequestContext requestContext)
        {
            new Localization().SetCulture(ECommerceProDataContext.LanguageID);
            base.Initialize(requestContext);
        }

        /// <summary>The culture name of the store's language, e.g. "bg-BG".</summary>
        protected string GetCultureName()
        {
            return Localization.GetCultureName(ECommerceProDataContext.LanguageID);
        }
    }
}
