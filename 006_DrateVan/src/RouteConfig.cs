/*
 * Builds the route table in one of two modes. Until configuration is initialized, every URL is
 * sent to Home/Config and SignalR hubs are not mapped. Afterwards, hubs are mapped first, followed
 * by named admin, store and SEO routes and then the conventional default. Routes match in
 * registration order, so this order decides which handler wins.
 */
using DrateVan.Infrastructure;
using Microsoft.AspNet.SignalR;
using System.Web.Mvc;
using System.Web.Routing;

namespace DrateVan
{
    public class RouteConfig
    {
        public static void RegisterRoutes(RouteCollection routes, bool configInitialized)
        {
            routes.IgnoreRoute("{resource}.axd/{*pathInfo}");

            if (!configInitialized)
            {
                routes.MapRoute(
                    name: "CatchAllRoute",
                    url: "{*url}",
                    defaults: new { controller = "Home", action = "Config" }
                );

                // Returning here leaves the catch-all as the only MVC route, so no other pattern
                // can take a request first.
                return;
            }

            // Mapped before the MVC routes so SignalR requests match ahead of any pattern below,
            // such as Default reading the hub path as a controller.
            RegisterHubs(routes);

            // After setup, the old Home/Config address opens the admin settings page instead.
            routes.MapRoute(
                name: "Config",
                url: "Home/Config",
                defaults: new { controller = "Admin", action = "Settings" }
            );

            routes.MapRoute(
               name: "Admin",
               url: "Admin",
               defaults: new { controller = "Admin", action = "Galleries", id = UrlParameter.Optional }
            );

            routes.MapRoute(
                name: "Category",
                url: "Category/{groupID}",
                defaults: new { controller = "Store", action = "Category", groupID = UrlParameter.Optional }
            );

            routes.MapRoute(
                name: "Item",
                url: "Item/{itemID}",
                defaults: new { controller = "Store", action = "Item", itemID = UrlParameter.Optional }
            );

            routes.MapRoute(
                 name: "ProductPage",
                 url: "ProductPage/{itemID}",
                 defaults: new { controller = "Store", action = "GetItemProfile", itemID = UrlParameter.Optional }
             );

            routes.MapRoute(
                 name: "SEOLinkItem",
                 url: "_/{seoLink}",
                 defaults: new { controller = "Layout", action = "ItemBySeoLink" }
             );

            // Matches any single-segment path, so a URL like /About reaches CategoryBySeoLink
            // rather than Default. The empty root path does not match, because seoLink has no
            // default.
            routes.MapRoute(
                name: "SEOLinkCategory",
                url: "{seoLink}",
                defaults: new { controller = "Layout", action = "CategoryBySeoLink" }
            );

            routes.MapRoute(
                name: "Default",
                url: "{controller}/{action}/{id}",
                defaults: new { controller = "Home", action = "Index", id = UrlParameter.Optional }
            );
        }

        private static void RegisterHubs(RouteCollection routes)
        {
            // Hub instances and their dependencies are resolved from the kernel exposed by
            // NinjectCommonFactory.
            var resolver = new NinjectSignalRDependencyResolver(NinjectCommonFactory.Kernel);

            var hubConfiguration = new HubConfiguration
            {
                Resolver = resolver
            };

            routes.MapHubs(hubConfiguration);
        }
    }
}
