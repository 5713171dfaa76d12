// Stand-in for ASP.NET SignalR's server side (Microsoft.AspNet.SignalR): only HubConfiguration,
// DefaultDependencyResolver and RouteCollection.MapHubs, which 006_DrateVan's RouteConfig and
// NinjectSignalRDependencyResolver use. No hub host runs here: the hub route "signalr/..." is
// registered and answers 503 Service Unavailable, so the rest of the routes work as ordered.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Routing;

namespace Microsoft.AspNet.SignalR
{
    /// <summary>Holds no services of its own: the store's resolver serves them from its kernel.</summary>
    public class DefaultDependencyResolver
    {
        public virtual object GetService(Type serviceType)
        {
            return null;
        }

        public virtual IEnumerable<object> GetServices(Type serviceType)
        {
            return Enumerable.Empty<object>();
        }
    }

    public class HubConfiguration
    {
        public DefaultDependencyResolver Resolver { get; set; }
    }

    public static class RouteExtensions
    {
        public const string DefaultHubUrl = "signalr";

        public static RouteBase MapHubs(this RouteCollection routes, HubConfiguration configuration)
        {
            var route = new Route(DefaultHubUrl + "/{*operation}", new HubRouteHandler(configuration));
            routes.Add("signalr.hubs", route);
            return route;
        }

        private sealed class HubRouteHandler : IRouteHandler, IHttpHandler
        {
            public HubRouteHandler(HubConfiguration configuration)
            {
            }

            public IHttpHandler GetHttpHandler(RequestContext requestContext)
            {
                return this;
            }

            public bool IsReusable
            {
                get { return true; }
            }

            public void ProcessRequest(HttpContext context)
            {
                context.Response.StatusCode = 503;
                context.Response.ContentType = "text/plain";
                context.Response.Write("No SignalR hub host runs here.");
            }
        }
    }
}
