/*
 * Makes sure, once per application, that the membership database and its tables exist before any
 * action of a decorated controller runs. OnActionExecuting hands the nested initializer type to
 * LazyInitializer, whose constructor does the setup work. The three static fields hold the
 * instance, the done flag and the lock, and every request shares them.
 */
using DrateVan.Models.DBContext;
using System;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Threading;
using System.Web.Mvc;
using WebMatrix.WebData;


namespace DrateVan.Filters
{
    [System.AttributeUsage(System.AttributeTargets.Class | System.AttributeTargets.Method, AllowMultiple = false, Inherited = true)]
    public sealed class InitializeSimpleMembershipAttribute : ActionFilterAttribute
    {
        private static SimpleMembershipInitializer _initializer;
        private static object _initializerLock = new object();
        private static bool _isInitialized;

        public override void OnActionExecuting(ActionExecutingContext filterContext)
        {
            // Runs the constructor at most once across threads. If it throws, the flag stays false
            // and the exception reaches this request, so the next request tries again.
            LazyInitializer.EnsureInitialized(ref _initializer, ref _isInitialized, ref _initializerLock);
        }

        private class SimpleMembershipInitializer
        {
            public SimpleMembershipInitializer()
            {
                // With a null initializer, opening the context here runs no database
                // initialization strategy. Whether the database exists is checked by hand below.
                Database.SetInitializer<ECommerceProDataContext>(null);
                
                try
                {
                    using (var context = new ECommerceProDataContext())
                    {
                        if (!context.Database.Exists())
                        {
                            ((IObjectContextAdapter)context).ObjectContext.CreateDatabase();
                        }
                    }

                    // Points membership at the DefaultConnection string and the StoreUserProfile
                    // table, keyed by UserId with UserName, and creates its tables if they are
                    // absent.
                    WebSecurity.InitializeDatabaseConnection("DefaultConnection", "StoreUserProfile", "UserId", "UserName", autoCreateTables: true);
                }
                catch (Exception ex)
                {
                    throw new InvalidOperationException("The ASP.NET Simple Membership database could not be initialized. For more information, please see http://go.microsoft.com/fwlink/?LinkId=256588", ex);
                }
            }
        }
    }
}
