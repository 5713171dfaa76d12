// Stand-in for ASP.NET SignalR's server side (Microsoft.AspNet.SignalR): only HubConfiguration,
// DefaultDependencyResolver and RouteCollection.MapHubs, which 006_DrateVan's RouteConfig and
// NinjectSignalRDependencyResolver use, and the Hub members its ChatHub calls. No hub host runs
// here: the hub route "signalr/..." is registered and answers 503 Service Unavailable, so the rest
// of the routes work as ordered, and no hub is ever made.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;
using System.Threading.Tasks;
using System.Web;
using System.Web.Routing;
using Microsoft.AspNet.SignalR.Hubs;

namespace Microsoft.AspNet.SignalR.Hubs
{
    public class HubCallerContext
    {
        public string ConnectionId { get; set; }

        public IPrincipal User { get; set; }

        public IDictionary<string, Cookie> RequestCookies { get; set; }
    }

    public interface IHubCallerConnectionContext
    {
        dynamic Caller { get; }

        dynamic Group(string groupName, params string[] excludeConnectionIds);
    }
}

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

    public class Cookie
    {
        public string Name { get; set; }

        public string Value { get; set; }
    }

    public interface IGroupManager
    {
        Task Add(string connectionId, string groupName);
    }

    /// <summary>The base of a hub; the host sets the caller, its clients and the groups.</summary>
    public abstract class Hub
    {
        public IHubCallerConnectionContext Clients { get; set; }

        public HubCallerContext Context { get; set; }

        public IGroupManager Groups { get; set; }

        public virtual Task OnDisconnected()
        {
            return Task.FromResult<object>(null);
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
