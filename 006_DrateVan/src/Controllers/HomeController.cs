/*
 * Serves the home page, two payment-provider return pages and the upload of the application's
 * configuration file. An upload replaces Config/App.config after copying the old file to a
 * timestamped backup, then reloads the settings and tests the database connection, copying the
 * backup back if either step fails. On success the loaded connection values go into the static
 * fields of ECommerceProDataContext and the application domain is unloaded so the site restarts
 * with the new file. Config accepts uploads without login only while the data context is not
 * initialized, while AppConfig always requires login.
 */
using System;
using System.IO;
using System.Web;
using System.Web.Mvc;
using DrateVan.Filters;
using DrateVan.Infrastructure.Services;
using DrateVan.Infrastructure.Services.Payments;
using DrateVan.Models.Configuration;
using DrateVan.Models.Payments;
using DrateVan.Infrastructure.Factories;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.DBContext;
using DrateVan.Models.Common;

namespace DrateVan.Controllers
{
    public class HomeController : LocalizationController
    {
        private void RestoreOldAppConfigurationHelper(string backUpAppConfigPath)
        {
            // Restores only when both files exist; if no backup was made because no App.config
            // existed before the upload, the uploaded file stays in place.
            string appConfig = Server.MapPath("~/Config/App.config");

            // restore auto-backup
            if (System.IO.File.Exists(appConfig) && System.IO.File.Exists(backUpAppConfigPath))
            {
                System.IO.File.Copy(backUpAppConfigPath, appConfig, true);
            }
        }

        private RedirectResult ConfigHelper(HttpPostedFileBase appConfigFile, string configView, string submitAction)
        {
            if (appConfigFile != null)
            {
                string FileName = appConfigFile.FileName.Substring(appConfigFile.FileName.LastIndexOf("\\") + 1);
                string appConfig = Server.MapPath("~/Config/App.config");
                // The tick count gives each backup a distinct name after App.config_, and
                // File.Copy with overwrite set to false throws if that name already exists.
                var autoBackupPath = appConfig + "_" + DateTime.Now.Ticks.ToString();

                try
                {
                    // auto-backup
                    if (System.IO.File.Exists(appConfig))
                    {
                        System.IO.File.Copy(appConfig, autoBackupPath, false);
                    }
                    appConfigFile.SaveAs(appConfig);
                }
                catch (Exception exc)
                {
                    // A failed backup or save is logged and shown to the user; nothing has been
                    // loaded yet, so no restore is attempted here.
                    ErrorReport.LogError(exc);
                    TempData["message"] = exc.Message;
                    return new RedirectResult("~/Home/" + submitAction);
                }

                var appConfigLoader = new AppConfigLoader();
                var appConfigLoaderStatus = appConfigLoader.Load();
                if (!appConfigLoaderStatus.Status)
                {
                    TempData["message"] = appConfigLoaderStatus.Message;
                    RestoreOldAppConfigurationHelper(autoBackupPath);
                    return new RedirectResult("~/Home/" + submitAction);
                }

                if (!ECommerceProDataContext.CheckDbConnection(appConfigLoader))
                {
                    TempData["message"] = Resources.Dictionary.strAlertNoDbConnection;
                    RestoreOldAppConfigurationHelper(autoBackupPath);
                    return new RedirectResult("~/Home/" + submitAction);
                }

                // These static fields are shared by the whole application and are set only after
                // both the load and the connection check have passed.
                ECommerceProDataContext.Initialized = appConfigLoaderStatus.Status;
                ECommerceProDataContext.DataSource = appConfigLoader.DataSource;
                ECommerceProDataContext.InitialCatalog = appConfigLoader.InitialCatalog;
                ECommerceProDataContext.UserID = appConfigLoader.UserID;
                ECommerceProDataContext.Password = appConfigLoader.Password;
                ECommerceProDataContext.LanguageID = appConfigLoader.LanguageID;


                // Unloading the domain makes ASP.NET start the application afresh on the next
                // request, so the redirect to the root runs against the new configuration.
                HttpRuntime.UnloadAppDomain();

                return new RedirectResult("~/");
            }

            TempData["message"] = Resources.Dictionary.strAlertNoUploadFile;
            return new RedirectResult("~/Home/" + submitAction);
        }


        // GET: /Home/
        [LpkAttribute]
        public ActionResult Index()
        {
            return View();
        }

        #region AppConfig

        public ActionResult Config()
        {
            return View();
        }

        [HttpPost]
        public ActionResult Config(HttpPostedFileBase appConfigFile)
        {
            // Before the first successful configuration anyone may upload; afterwards an anonymous
            // request gets 401.
            if (ECommerceProDataContext.Initialized && !Request.IsAuthenticated)
            {
                return new HttpUnauthorizedResult();
            }
            return ConfigHelper(appConfigFile, "Config", "Config");
        }

        [Authorize]
        public ActionResult AppConfig()
        {
            return View();
        }

        [Authorize]
        [HttpPost]
        public ActionResult AppConfig(HttpPostedFileBase appConfigFile)
        {
            return ConfigHelper(appConfigFile, "AppConfig", "AppConfig");
        }

        #endregion

        #region Paybg

        public ActionResult EPayBGConfirmPayment()
        {
            return View();
        }

        public ActionResult EPayBGCancelPayment()
        {
            return View();
        }

        #endregion

    }
}
