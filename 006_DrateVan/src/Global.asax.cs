/*
 * Starts the web application by loading store configuration. Only when the configuration loads and
 * the database can be reached does it set up the database, bundles, dependency injection, shipping
 * services, culture, courier settings, licensed domains, areas and global filters. Routes are
 * registered in every case and are told whether that setup finished. Unhandled errors are logged,
 * and requests that fail with no user found are sent to the login page.
 */
using System.Data.Entity;
using System.Web.Http;
using System.Web.Mvc;
using System.Web.Optimization;
using System.Web.Routing;
using DrateVan.App_Start;
using DrateVan.Infrastructure;
using DrateVan.Infrastructure.Factories;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Infrastructure.Services.Shipping;
using DrateVan.Models.Configuration;
using DrateVan.Models.Common;
using DrateVan.Models.Couriers;
using DrateVan.Models.DBContext;
using DrateVan.Models.Orders;
using DrateVan.Models.WarehousePro;
using DrateVan.Models.Binders;
using DrateVan.Models.ViewModels;
using System;

namespace DrateVan
{
    public class MvcApplication : System.Web.HttpApplication
    {
        /// <summary>
        /// Registering couriers service - creation stuff and available services
        /// </summary>
        private void RegisterShippingServices()
        {
            // The speedy and post registrations share this one array, so both get the same three
            // repository instances. The delivery point service gets a new array with a
            // DeliveryPoint repository first.
            object[] ctorParams = new object[]
            {
                new GenericRepository<ECommerceProDataContext, StoreItemReference>(),
                new GenericRepository<ECommerceProDataContext, StoreOrder>(),
                new GenericRepository<ECommerceProDataContext, BillOfLading>()
            };
            ShippingServiceFactory.RegisterService(DeliveryMethod.SpeedyCourier,
                new CreationContext { ServiceType = typeof(SpeedyService), CtorParams = ctorParams });

            ShippingServiceFactory.RegisterService(DeliveryMethod.Post,
                new CreationContext { ServiceType = typeof(PostDeliveryService), CtorParams = ctorParams });

            ctorParams = new object[]
            {
                new GenericRepository<ECommerceProDataContext, DeliveryPoint>(),
                new GenericRepository<ECommerceProDataContext, StoreItemReference>(),
                new GenericRepository<ECommerceProDataContext, StoreOrder>(),
                new GenericRepository<ECommerceProDataContext, BillOfLading>()
            };
            ShippingServiceFactory.RegisterService(DeliveryMethod.DeliveryPoint,
                new CreationContext { ServiceType = typeof(DeliveryPointsService), CtorParams = ctorParams });

        }

        protected void Application_Start()
        {
            // Set before anything else in startup that may log.
            ErrorReport.LogFilePath = Server.MapPath("~/Config/eCommercePro.log");
            ViewEngineConfig.RemoveWebFormsViewEngine();
            EmailTemplatesManager.Load(Server.MapPath("~/EmailTemplates/"));
            StoreConfiguration.ConfigurationFilePath = Server.MapPath("~/Config/StoreConfig.xml");
            AppConfigLoader configLoader = new AppConfigLoader();
            OperationStatus opStatus = configLoader.Load();
            // The load status decides the rest of startup. It is reset to false below if the
            // connection check fails.
            ECommerceProDataContext.Initialized = opStatus.Status;
            ModelBinders.Binders.Add(typeof(CreateBillOfLadingModel), new CreateBillofLadingBinder());
     

            if (ECommerceProDataContext.Initialized)
            {
                ECommerceProDataContext.DataSource = configLoader.DataSource;
                ECommerceProDataContext.InitialCatalog = configLoader.InitialCatalog;
                ECommerceProDataContext.UserID = configLoader.UserID;
                ECommerceProDataContext.Password = configLoader.Password;
                ECommerceProDataContext.LanguageID = configLoader.LanguageID;

                if (ECommerceProDataContext.CheckDbConnection(configLoader))
                {
                    // The initializer is registered before the first context is created, and
                    // Initialize(false) runs it now at startup rather than on the first query.
                    Database.SetInitializer<ECommerceProDataContext>(new DatabaseInit());

                    var context = new ECommerceProDataContext();
                    context.Database.Initialize(false);

                    BundleConfig.RegisterBundles(BundleTable.Bundles, configLoader.CultureName);


                    ControllerBuilder.Current.SetControllerFactory(new NinjectControllerFactory());
                    RegisterShippingServices();

                    Localization localization = new Localization();
                    localization.SetCulture(ECommerceProDataContext.LanguageID);

                    CouriersSettings.GetInstance().Save();

                    //Reads license and registered domain names
                    Filters.Lpk.rDom(Server.MapPath("~/Config/"));

                    AreaRegistration.RegisterAllAreas();
                    FilterConfig.RegisterGlobalFilters(GlobalFilters.Filters);
                }
                else
                {
                    ECommerceProDataContext.Initialized = false;
                }
            }
            // Runs whether or not setup succeeded. It passes the final flag, which is false when
            // loading configuration or the connection check failed.
            RouteConfig.RegisterRoutes(RouteTable.Routes, ECommerceProDataContext.Initialized);
        }

        protected void Application_Error()
        {
            Exception ex = Server.GetLastError();
            // Redirects to login and clears the error, but execution continues, so the exception
            // is still logged below.
            if (ex is InvalidOperationException && ex.Message.ToLower().Contains("no user found"))
            {
                Response.Redirect("~/Account/Login");
                Server.ClearError();
            }
            // The inner exception, when present, is logged before the outer one.
            if (ex.InnerException != null)
            {
                ErrorReport.LogError(ex.InnerException);
            }
            ErrorReport.LogError(ex);
        }
    }
}
