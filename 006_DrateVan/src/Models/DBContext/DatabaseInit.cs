/*
 * Prepares the store database as the Entity Framework initializer for ECommerceProDataContext.
 * InitializeDatabase detects an older schema through StoreHiddenGoodGroups and renames its tables
 * with a ___ prefix. Because StoreOrders is among the renamed tables, the next check fails, so the
 * store schema is created without the tables the regex strips, then seeded with currencies,
 * settings, roles and administrators. Both paths then sync the stored DB version and run the
 * numbered upgrade scripts. ImportOldAppVersionData can afterwards copy settings and customers out
 * of the renamed ___ tables.
 */
namespace DrateVan.Models.DBContext
{
    using System;
    using System.Text.RegularExpressions;
    using System.Collections.Generic;
    using System.Linq;
    using System.Data.Entity;
    using WebMatrix.WebData;
    using System.Web.Security;
    using System.ComponentModel.DataAnnotations.Schema;
    using DrateVan.Models;
    using DrateVan.Infrastructure.Services;
    using DrateVan.Infrastructure;
    using DrateVan.Models.Configuration;
    using DrateVan.Models.Import;
    using DrateVan.Models.Common;
    using System.Data.SqlClient;
    using System.Security.Cryptography;
    using System.Text;
    using System.Configuration;
    using DrateVan.Models.WarehousePro;

    using Common;
    using System.IO;
    using System.Web;

    public class DatabaseInit : IDatabaseInitializer<ECommerceProDataContext>
    {
        /// <summary>
        /// Needs at least one StoreCurrencies row, because First throws on an empty set. The first
        /// row's code, upper-cased, becomes DefaultCurrency, while the partner, object, operator
        /// and currency ids are all set to 1.
        /// </summary>
        private void InitDefaultConfigurations(ECommerceProDataContext context)
        {
            WarehouseProCurrency currency = context.StoreCurrencies.First();
            StoreConfiguration.Configuration.DefaultPartnerID = 1;
            StoreConfiguration.Configuration.DefaultObjectID = 1;
            StoreConfiguration.Configuration.GoodsSourceObjects 
                = new List<int> { 1 };
            StoreConfiguration.Configuration.DefaultOperatorID = 1;
            StoreConfiguration.Configuration.DefaultCurrency = currency.Currency.ToUpper();
            StoreConfiguration.Configuration.DefaultCurrencyID = 1;
            StoreConfiguration.Configuration.DBVersion = System.Configuration.ConfigurationManager.AppSettings["DBVersion"];

            StoreConfiguration.Configuration.SaveConfiguration();
        }


        /// <summary>
        /// Only adds the row to the context; the caller's SaveChanges writes it. The secret keys,
        /// EPayMIN, the Paypal email and currency code and InkterkassaID stay null, so IsValid
        /// reports Paypal, Epay and Interkassa as incomplete until they are filled. Payment on
        /// delivery is the only method that starts active.
        /// </summary>
        private void InitDefaultPaymentConfigurations(ECommerceProDataContext context)
        {
            context.StorePaymentConfigurations.Add(new StorePaymentsConfiguration()
            {
                EPaySubmitUrl = "https://www.epay.bg",
                EPaySubmitDataFormat = "MIN={0}|INVOICE={1}|AMOUNT={2}|EXP_TIME={3}|DESCR={4}|ENCODING=utf-8",
                EPayPaymentMode = "paylogin",

                PaypalSubmitUrl = "https://www.paypal.com/cgi-bin/webscr",
                PaypalCommand = "_xclick",
                PaypalPaymentButtonUrl = "https://www.paypal.com/en_GB/i/btn/btn_buynow_LG.gif",
                PaypalFeedbackCommand = "_notify-synch",

                IncludeShippingPriceInTotal = false,

                ActivateEpay = false,
                ActivatePaypal = false,
                ActivatePaymentOnDelivery = true
            });
        }

        private void InitCurrencies(ECommerceProDataContext context)
        {
            var currencies = new List<WarehouseProCurrency>()
            {
                new WarehouseProCurrency { Currency = "BGN", Description = "Български лев", ExchangeRate = 1},
                new WarehouseProCurrency { Currency = "EUR", Description = "Euro", ExchangeRate = 1},
                new WarehouseProCurrency { Currency = "USD", Description = "US dollar", ExchangeRate = 1},
                new WarehouseProCurrency { Currency = "RUB", Description = "Русский рубль", ExchangeRate = 1}
            };

            foreach (var item in currencies)
            {
                // Only the stored side is upper-cased, since the seed codes are already upper
                // case, so a stored "eur" also blocks adding EUR. Existing currencies are never
                // overwritten, and each seeded one starts with an exchange rate of 1.
                var currency = context.StoreCurrencies.FirstOrDefault(x => x.Currency.ToUpper() == item.Currency);
                
                if (currency == null)
                    context.StoreCurrencies.Add(item);
            }
        }

        private void CreateDefaultRoles()
        {
            Roles.CreateRole("Administrator");
            Roles.CreateRole("User");
        }

        private void CreateAdministratorAccounts(ECommerceProDataContext context)
        {
            // Extra StoreUserProfile column values shared by every administrator account created
            // below.
            var defaultUserProperties = new
            {
                PartnerID = 1,
                Names = " - ",
                Email = "admin@notexists.com",
                Phone = " - ",
                UserType = UserTypes.Person
            };

            var nomenclaturesService = (INomenclaturesService)NinjectCommonFactory.GetInstance(typeof(INomenclaturesService));
            var users = nomenclaturesService.UsersList;

            // Counts every listed user, including those later skipped for their level. Example:
            // users A (level 0) and B (level 1, blank password) give a count of 2, so B is skipped
            // and no account is created. B alone would get an account with an empty password.
            var usersCount = users.Count;

            foreach (var user in users)
            {
                // Users with a level of zero or below never become administrators.
                if (user.UserLevel <= 0)
                    continue;

                // A failure for one user, such as a duplicate name or a null decrypted password
                // reaching Trim, is logged and the loop moves on to the next user.
                try
                {
                    var pswd = Telbebex.Common.Crypto.DecryptText(user.Password);

                    if (usersCount > 1 && string.IsNullOrEmpty(pswd.Trim()))
                        continue;

                    WebSecurity.CreateUserAndAccount(user.Name, pswd, defaultUserProperties);
                    Roles.AddUserToRole(user.Name, "Administrator");
                }
                catch (Exception ex)
                {
                    ErrorReport.LogError(ex);
                }
            }
        }

        /// <summary>
        /// Renames six old tables in one batch so the import methods can still read their data; a
        /// SQL error is logged, not rethrown. Renaming StoreOrders is what makes
        /// InitializeDatabase's next check fail and rebuild the schema.
        /// </summary>
        private void BackUpOldTables(ECommerceProDataContext context)
        {
            var sqlCommand =
               "EXEC sp_rename StoreBanners, ___StoreBanners; "
               + "EXEC sp_rename StoreConfigurations, ___StoreConfigurations; "
               + "EXEC sp_rename StoreCustomers, ___StoreCustomers; "
               + "EXEC sp_rename StoreHiddenGoodGroups, ___StoreHiddenGoodGroups; "
               + "EXEC sp_rename StoreOrders, ___StoreOrders; "
               + "EXEC sp_rename StorePages, ___StorePages; ";

            try
            {
                context.Database.ExecuteSqlCommand(sqlCommand);
            }
            catch (SqlException ex)
            {
                ErrorReport.LogError(ex);
            }
        }

        private void ExecuteUpgradeScripts(ECommerceProDataContext dbContext)
        {
            string dbVersion = System.Configuration.ConfigurationManager.AppSettings["DBVersion"];
            // The last three characters of DBVersion must be digits, or int.Parse throws; they
            // give the highest script number to run.
            int lastScriptNumber = int.Parse(dbVersion.Substring(dbVersion.Length - 3));

            int decemberCommit = 30;

            // Runs every script from 31 up to that number on each initialization, not only new
            // ones, so scripts must tolerate being run again. Example: a DBVersion of v100.033
            // runs v100.031.sql, v100.032.sql and v100.033.sql from the Upgrade folder and skips
            // any file that is absent.
            for (int commit = decemberCommit + 1; commit <= lastScriptNumber; commit++)
            {
                try
                {
                    // MapPath needs a live HttpContext, so this only works during a request.
                    string scriptFile = HttpContext.Current.Server.MapPath("~/Models/DBContext/Upgrade/"
                        + dbVersion.Substring(0, 4) + "." + String.Format("{0:000}", commit) + ".sql");

                    if (System.IO.File.Exists(scriptFile))
                    {
                        string scriptContent = System.IO.File.ReadAllText(scriptFile);

                        // Any error while a script executes is swallowed without logging, and the
                        // loop goes on to the next number; only file I/O errors reach the outer
                        // handler.
                        try
                        {
                            dbContext.Database.ExecuteSqlCommand(scriptContent);
                        }
                        catch
                        {
                            continue;
                        }
                    }
                }
                catch (IOException ex)
                {
                    ErrorReport.LogError(ex);
                }
            }
        }

        /// <summary>
        /// Copies the DBVersion app setting into the stored configuration and saves it only when
        /// the two differ; the result is always true.
        /// </summary>
        private bool UpdateAppAndDBVersion()
        {
            if (StoreConfiguration.Configuration.DBVersion
                != System.Configuration.ConfigurationManager.AppSettings["DBVersion"])
            {
                StoreConfiguration.Configuration.DBVersion
                    = System.Configuration.ConfigurationManager.AppSettings["DBVersion"];

                StoreConfiguration.Configuration.SaveConfiguration();
            }

            return true;
        }

        /// <summary>
        /// Wraps context.SaveChanges so that entity validation errors are logged and rethrown as a
        /// readable list, while other exceptions pass through unchanged. Example: a four-character
        /// PaypalCurrencyCode yields a line naming StorePaymentsConfiguration, then "-
        /// PaypalCurrencyCode : " followed by the MaxLength message.
        /// </summary>
        private int SaveChanges(ECommerceProDataContext context)
        {
            try
            {
                return context.SaveChanges();
            }
            catch (System.Data.Entity.Validation.DbEntityValidationException dbEx)
            {
                // Collect the error messages.
                var errorMessages = new StringBuilder();

                foreach (var validationErrors in dbEx.EntityValidationErrors)
                {
                    errorMessages.AppendFormat("{0} failed validation\n", validationErrors.Entry.Entity.GetType());

                    foreach (var validationError in validationErrors.ValidationErrors)
                    {
                        errorMessages.AppendFormat("- {0} : {1}", validationError.PropertyName, validationError.ErrorMessage);
                        errorMessages.AppendLine();
                    }
                }

                // Log the error messages and then throw a new exception that 
                // contains them.
                ErrorReport.LogMessage(errorMessages.ToString());
                // Keeps the original exception as the inner exception, so callers still catch a
                // DbEntityValidationException.
                throw new System.Data.Entity.Validation.DbEntityValidationException(
                    "Entity Validation Failed - errors follow:\n" +
                    errorMessages.ToString(), dbEx
                );
            }
        }

        /// <summary>
        /// Copies the first row of the renamed ___StoreConfigurations table into the current
        /// configuration and saves it. Only SqlException is caught, so an empty table makes First
        /// throw out of this method.
        /// </summary>
        private static OperationStatus ImportConfigurations(ECommerceProDataContext dbContext)
        {
            var result = new OperationStatus();

            try
            {
                var dbConfigurationTypes = dbContext.Database.SqlQuery<OldStoreConfiguration>(
                "SELECT * FROM ___StoreConfigurations");

                var storeConfiguration = dbConfigurationTypes.First();

                string smtpHost = "";
                int smtpPort = 25;

                if (!String.IsNullOrEmpty(storeConfiguration.SmtpHost))
                {
                    // A value like "mail:587" gives host "mail" and port 587, and extra colon
                    // parts are ignored. A non-numeric port makes TryParse set 0, while a value
                    // without a colon, or an empty one, keeps port 25.
                    string[] dbHostParts = storeConfiguration.SmtpHost.Split(new char[] { ':' });

                    if (dbHostParts.Count() > 1)
                    {
                        smtpHost = dbHostParts[0];
                        int.TryParse(dbHostParts[1], out smtpPort);
                    }
                    else if (dbHostParts.Count() == 1)
                    {
                        smtpHost = dbHostParts[0];
                    }
                }

                StoreConfiguration.Configuration.SmtpHost = smtpHost;
                StoreConfiguration.Configuration.SmtpPort = smtpPort;
                StoreConfiguration.Configuration.SmtpUser = storeConfiguration.SmtpUser;
                StoreConfiguration.Configuration.SmtpPassword = storeConfiguration.SmtpPassword;
                StoreConfiguration.Configuration.SmtpSubject = storeConfiguration.smtpSubject;
                StoreConfiguration.Configuration.SmtpSender = storeConfiguration.smtpSender;
                StoreConfiguration.Configuration.SmtpAdminEmailsList = storeConfiguration.mailsList;
                StoreConfiguration.Configuration.DefaultPartnerID = storeConfiguration.partnerID;
                StoreConfiguration.Configuration.DefaultObjectID = storeConfiguration.objectID;
                // The old single object becomes the only goods source.
                StoreConfiguration.Configuration.GoodsSourceObjects = new List<int> { storeConfiguration.objectID };
                StoreConfiguration.Configuration.DefaultOperatorID = storeConfiguration.operatorID;
                StoreConfiguration.Configuration.DefaultSeoPageTitle = storeConfiguration.pageTitle;
                StoreConfiguration.Configuration.DefaultSeoPageKeywords = storeConfiguration.seoKeywords;
                StoreConfiguration.Configuration.DefaultSeoPageDescription = storeConfiguration.seoDescription;

                StoreConfiguration.Configuration.SaveConfiguration();

                dbContext.SaveChanges();

                result.Status = true;
            }
            catch (SqlException ex)
            {
                ErrorReport.LogError(ex);

                result.Status = false;
                result.Message = Resources.Dictionary.strAlertImportSettingsError;
            }

            return result;
        }

        /// <summary>
        /// Creates a membership account in the User role for each row of ___StoreCustomers,
        /// counting rows processed and rows imported. Status is true whenever the initial query
        /// call returns, even if every row fails.
        /// </summary>
        private static OperationStatus ImportUsers(ECommerceProDataContext dbContext)
        {
            var result = new OperationStatus();

            var dbUsers = default(IEnumerable<OldUserProfile>);

            int usersProceeded = 0;
            int successfullyImported = 0;

            try
            {
                // SqlQuery runs only when enumerated, so a missing table usually surfaces in the
                // loop's SqlException handler, where it is logged and both counts stay at zero.
                dbUsers = dbContext.Database.SqlQuery<OldUserProfile>(
                "SELECT * FROM ___StoreCustomers");
            }
            catch (SqlException ex)
            {
                ErrorReport.LogError(ex);

                result.Status = false;
                result.Message = Resources.Dictionary.strAlertImportUsersError;

                return result;
            }

            if (dbUsers != null)
            {
                try
                {
                    foreach (var user in dbUsers)
                    {
                        usersProceeded++;

                        try
                        {
                            // Uses the old password as stored and does not require a confirmation
                            // token.
                            WebSecurity.CreateUserAndAccount(
                                user.Username,
                                user.Password,
                                new
                                {
                                    UserType = user.UserType,
                                    Names = user.Names,
                                    Address = user.Address,
                                    PostCode = user.PostCode,
                                    Phone = user.Phone,
                                    Email = user.Email,
                                    VatNumber = user.VatNumber,
                                    Bulstat = user.Bulstat,
                                    MOL = user.MOL,
                                    IDCardNumber = "",
                                    IDCardIssuedBy = "",
                                    VatResponsible = "",
                                    VATNumberCodeType = "",
                                    PartnerID = user.PartnerID,
                                }
                                , false);

                            Roles.AddUserToRole(user.Username, "User");

                            successfullyImported++;
                        }
                        catch (MembershipCreateUserException ex)
                        {
                            // A rejected user, such as a duplicate username, is logged with its
                            // status code and counted as processed but not imported.
                            ErrorReport.LogMessage(user.Username + " -> " + ex.StatusCode);
                        }
                    }
                }
                catch (SqlException ex)
                {
                    ErrorReport.LogMessage(ex.ToString());
                }
            }

            // Example: ten rows with two duplicate usernames report 8 imported out of 10.
            result.Message = string.Format(Resources.Dictionary.strAlertNumberOfImportedUsers, successfullyImported, usersProceeded);
            result.Status = true;

            return result;
        }
        
        /// <summary>
        /// Imports configurations first, then users, on a new context. The combined status is true
        /// only if both succeed, and the two messages are joined with a space, so a successful
        /// configuration import, which sets no message, leaves a leading space.
        /// </summary>
        public static OperationStatus ImportOldAppVersionData()
        {
            var dbContext = new ECommerceProDataContext();
            var finalResult = new OperationStatus();
            var configurationImportResult = ImportConfigurations(dbContext);
            var usersImportResult = ImportUsers(dbContext);

            finalResult.Status = configurationImportResult.Status && usersImportResult.Status;
            finalResult.Message = configurationImportResult.Message + " " + usersImportResult.Message;

            return finalResult;
        }

        /// <summary>
        /// Entity Framework calls this with the context to prepare, and every step below runs
        /// against that context.
        /// </summary>
        public void InitializeDatabase(ECommerceProDataContext context)
        {
            bool tableFound = false;
            bool isOldVersion = false;

            // taka e poveche za bezpiechnost - samo v starite versii imashe takaa tablica
            try
            {
                context.Database.ExecuteSqlCommand("SELECT * FROM StoreHiddenGoodGroups");
                isOldVersion = true;
            }
            catch
            {
                isOldVersion = false;
            }

            if (isOldVersion)
            {
                BackUpOldTables(context);
            }

            try
            {
                // StoreOrders exists only after an earlier full setup, so its absence selects the
                // create-and-seed branch, and that SqlException is logged each time.
                context.Database.ExecuteSqlCommand("SELECT TOP 1 * FROM StoreOrders");
                tableFound = true;
            }
            catch (SqlException ex)
            {
                tableFound = false;
                ErrorReport.LogError(ex);
            }

            if (!tableFound)
            {
                var dbContext = ((System.Data.Entity.Infrastructure.IObjectContextAdapter)context);
                // Generates CREATE statements for every entity set in the model.
                string sToExecute = dbContext.ObjectContext.CreateDatabaseScript();
                // Newlines are dropped outright. Each statement that starts with create and
                // contains a listed name fragment before its closing semicolon is then removed,
                // ignoring case; for example, the create statement for a table named Goods
                // disappears entirely.
                sToExecute = sToExecute.Replace("\n", "");
                sToExecute = sToExecute.Replace("\r", "");

                // spira ne syzdavaneto na tablicite syshtestvuvashti vv versiqta na warehouse pro
                var removeScriptDeclarationRegex = new Regex(
                    "create[^;]+Goods[^;]+;"
                    + "|create[^;]+Partners[^;]+;"
                    + "|create[^;]+GoodsGroups[^;]+;"
                    + "|create[^;]+Currencies[^;]+;"
                    + "|create[^;]+VATGroups[^;]+;"
                    + "|create[^;]+Objects[^;]+;"
                    + "|create[^;]+Users[^;]+;"
                    + "|create[^;]+Store][^;]+;"
                    + "|create[^;]+Lots[^;]+;", RegexOptions.IgnoreCase);

                // maha tezi syzdavaniq na tablici
                sToExecute = removeScriptDeclarationRegex.Replace(sToExecute, "");

                // Create the database objects based on the SQL script
                context.Database.ExecuteSqlCommand(sToExecute);

                // The currencies are seeded and saved first, so that the default currency can be
                // read from the warehouse table.
                InitCurrencies(context);
                SaveChanges(context);
                InitDefaultConfigurations(context);
                InitDefaultPaymentConfigurations(context);

                // This writes the payment configuration.
                SaveChanges(context);

                // autoCreateTables is true, so the membership tables for StoreUserProfile are
                // created here. This must come before CreateDefaultRoles and
                // CreateAdministratorAccounts, which need an initialized WebSecurity.
                WebSecurity.InitializeDatabaseConnection(context.Database.Connection.ConnectionString, "System.Data.SqlClient", "StoreUserProfile", "UserId", "UserName", true);

                CreateDefaultRoles();
                CreateAdministratorAccounts(context);

                IMenuService menuService = (IMenuService)NinjectCommonFactory.GetInstance(typeof(IMenuService));

            }
            else
            {
                // An existing database still needs WebSecurity set up once per application, and
                // WebSecurity rejects a second initialization, hence the guard.
                if (!WebSecurity.Initialized)
                {
                    WebSecurity.InitializeDatabaseConnection(context.Database.Connection.ConnectionString, "System.Data.SqlClient", "StoreUserProfile", "UserId", "UserName", true);
                }
            }

            // Both branches end here: the version is synced first, then the upgrade scripts run,
            // then the warehouse settings are initialized from the context.
            UpdateAppAndDBVersion();
            ExecuteUpgradeScripts(context);

            WarehouseProConfiguration.Init(context);
        }
    }
}
