using System.Web.Optimization;

namespace DrateVan
{
    public class BundleConfig
    {
        /// <summary>
        /// The site style sheet, which the layout renders as "~/Content/css". The culture name
        /// (App.config's language, e.g. "bg-bg") picks no bundle of its own: the views carry no
        /// per-language scripts.
        /// </summary>
        public static void RegisterBundles(BundleCollection bundles, string cultureName)
        {
            bundles.Add(new StyleBundle("~/Content/css").Include("~/Content/Site.css"));
        }
    }
}
