using System;
using System.Web.Mvc;

namespace DrateVan.Filters
{
    /// <summary>
    /// Lets an order be submitted only from the store's own pages: the posting page (Origin, else
    /// Referer) must be on the host the request came to; otherwise the answer is 403.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Method, AllowMultiple = false, Inherited = true)]
    public class AuthorizeSubmitAttribute : FilterAttribute, IAuthorizationFilter
    {
        public void OnAuthorization(AuthorizationContext filterContext)
        {
            var request = filterContext.HttpContext.Request;
            Uri source = null;
            var origin = request.Headers["Origin"];
            if (!string.IsNullOrEmpty(origin))
            {
                Uri.TryCreate(origin, UriKind.Absolute, out source);
            }
            else
            {
                source = request.UrlReferrer;
            }

            if (source == null || !string.Equals(source.Host, request.Url.Host, StringComparison.OrdinalIgnoreCase))
            {
                filterContext.Result = new HttpStatusCodeResult(403, "The order must be submitted from the store's pages.");
            }
        }
    }
}
