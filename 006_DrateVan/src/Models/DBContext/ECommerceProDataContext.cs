using DrateVan.Infrastructure.Attributes;
using DrateVan.Models.Chat;
using DrateVan.Models.Common;
using DrateVan.Models.Configuration;
using DrateVan.Models.Couriers;
using DrateVan.Models.Layout;
using DrateVan.Models.Menu;
using DrateVan.Models.Orders;
using DrateVan.Models.Payments;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using System;
using System.Data.Common;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration.Conventions;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Core.EntityClient;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Reflection;
using System.Globalization;
using System.Data.Entity.Core.Objects;
using System.Data.Entity.Core.Metadata.Edm;

namespace DrateVan.Models.DBContext
{

    /// <summary>
    /// DB Context Class for Telbebex eCommerce Pro.
    /// </summary>
    public class ECommerceProDataContext : DbContext
    {
        /// <summary>
        /// Nothing shown reads or sets this flag.
        /// </summary>
        public static bool Initialized = false;

        /// <summary>
        /// Static variables to hold the static connection properties.
        /// </summary>
        public static String InitialCatalog = String.Empty;
        /// <summary>
        /// These statics must be filled before any context is built, because the constructor reads
        /// them on every call.
        /// </summary>
        public static String DataSource = String.Empty;
        public static String UserID = String.Empty;
        public static String Password = String.Empty;
        /// <summary>
        /// -1 is the starting value, before any language is chosen.
        /// </summary>
        public static int LanguageID = -1;

        /// <summary>
        /// eCommerce Pro Users 
        /// </summary>
        public DbSet<UserProfile> UserProfiles { get; set; }

        /// <summary>
        /// Menu Items
        /// </summary>
        public DbSet<StoreMenuItem> StoreMenu { get; set; }

        /// <summary>
        /// Warehouse Pro Items (Goods)
        /// </summary>
        public DbSet<StoreItem> StoreItems { get; set; }

        /// <summary>
        /// WareHouse Pro Orders
        /// </summary>
        public DbSet<StoreOrder> StoreOrders { get; set; }

        /// <summary>
        /// WareHouse Pro Payments
        /// </summary>
        public DbSet<StorePaymentDetails> StorePaymentDetails { get; set; }
     
        /// <summary>
        /// WareHouse Pro Items Groups
        /// </summary>
        public DbSet<WarehouseProItemsGroup> StoreItemsGroups { get; set; }

        /// <summary>
        /// WareHouse Pro Currencies
        /// </summary>
        public DbSet<WarehouseProCurrency> StoreCurrencies { get; set; }

        /// <summary>
        /// Telbebex eCommerce Pro User Submissions
        /// </summary>
        public DbSet<StoreSubmission> StoreSubmissions { get; set; }

        /// <summary>
        /// Store's payment options
        /// </summary>
        public DbSet<StorePaymentsConfiguration> StorePaymentConfigurations { get; set; }

        /// <summary>
        /// WareHouse Pro VAT Groups
        /// </summary>
        public DbSet<WarehouseProVatGroup> StoreVatGroups { get; set; }

        /// <summary>
        /// WareHouse Pro Stores
        /// </summary>
        public DbSet<WarehouseProStore> WarehouseProStore { get; set; }

        /// <summary>
        /// eCommerce Pro Layout Conifgurations
        /// </summary>
        public DbSet<StoreLayoutConfiguration> StoredLayoutConfigurations { get; set; }

        /// <summary>
        /// Visitor Trakcing
        /// </summary>
        public DbSet<StoreTracker> StoreStatistics { get; set; }

        /// <summary>
        ///  WareHouse Pro Item References
        /// </summary>
        public DbSet<StoreItemReference> StoreItemReferences { get; set; }

        /// <summary>
        /// Chat
        /// </summary>
        public DbSet<ChatConversation> StoreChatConversations { get; set; }

        /// <summary>
        /// WareHouse Pro Lots
        /// </summary>
        public DbSet<WarehouseProLot> StoreLots { get; set; }

        /// <summary>
        /// Amount Calculator Delivery Points
        /// </summary>
        public DbSet<DeliveryPoint> DeliveryPoints { get; set; }

        /// <summary>
        /// Quick orders
        /// </summary>
        public DbSet<QuickOrder> QuickOrders { get; set; }

        /// <summary>
        /// Delivery bill of lading
        /// </summary>
        public DbSet<BillOfLading> BillOfLadings { get; set; }

        /// <summary>
        /// Online store settings.
        /// </summary>
        public DbSet<Models.Configuration.StoreSettings> StoreSettings { get; set; }

        /// <summary>
        /// User Shopping Cart Entries
        /// </summary>
        public DbSet<ShoppingCartEntry> ShoppingCartEntries { get; set; }

        /// <summary>
        /// WareHouse Pro Partners
        /// </summary>
        public DbSet<WarehouseProPartner> StorePartners { get; set; }
        
        /// <summary>
        /// WareHouse Pro Project
        /// </summary>
        public DbSet<WarehouseProObject> StoreObjects { get; set; }
        
        /// <summary>
        /// WareHouse Pro Users
        /// </summary>
        public DbSet<WarehouseProUser> StoreOperators { get; set; }

        /// <summary>
        /// Site Pages
        /// </summary>
        public DbSet<StorePage> StorePages { get; set; }

        /// <summary>
        /// Default Constructor
        /// </summary>
        public ECommerceProDataContext()
        {
            // Construct the conection string
            var builder = new SqlConnectionStringBuilder();

            // Only DataSource is checked; an empty catalog, user or password still reaches the
            // builder unchanged.
            if (String.IsNullOrEmpty(DataSource))
            {
                throw new ArgumentException("Database connection information missing!");
            }

            builder.InitialCatalog = InitialCatalog;
            builder.DataSource = DataSource;
            builder.UserID = UserID;
            builder.Password = Password;
            // PersistSecurityInfo keeps the password readable from the connection's string after
            // it opens.
            builder.PersistSecurityInfo = true;
            // MARS lets one connection hold several open readers, for example when lazy loading
            // runs during an enumeration.
            builder.MultipleActiveResultSets = true;

            // The connection string is set after the base constructor has run, so it replaces
            // whatever string the base picked by convention.
            this.Database.Connection.ConnectionString = builder.ConnectionString;
        }

        /// <summary>
        /// Builds the generated SQL update statements of the pending changes
        /// </summary>
        /// <param name="sender">Object context</param>
        /// <param name="e">Empty parameter</param>
        public void objContext_SavingChanges(object sender, EventArgs e)
        {
            // The text is built here but never written or returned, so the method has no outside
            // effect beyond running the translator.
            StringBuilder logStringBuilder = new StringBuilder();
            // Get the current database connection
            var dbConnectionProperty = sender.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public).Where(p => p.Name == "Connection").Select(p => p.GetValue(sender, null));
            // The cast throws if the sender's Connection is not an EntityConnection, and
            // SingleOrDefault gives null if there is no such property.
            var dbConnection = (EntityConnection)dbConnectionProperty.SingleOrDefault();

            // Get current objects state manager
            var objectStateManager = (ObjectStateManager)sender.GetType().GetProperty("ObjectStateManager", BindingFlags.Instance | BindingFlags.Public).GetValue(sender, null);

            // This dereference fails when the sender had no Connection property.
            var metadataWs = dbConnection.GetMetadataWorkspace();

            // This is a non-public Entity Framework type found by its name, so it works only while
            // that assembly keeps the type and this constructor shape.
            var updateTransType = sender.GetType().Assembly.GetType("System.Data.Mapping.Update.Internal.UpdateTranslator");
            var updateTranslator = Activator.CreateInstance(updateTransType, BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { objectStateManager, metadataWs, dbConnection, dbConnection.ConnectionTimeout }, CultureInfo.InvariantCulture);
            var produceCommands = updateTranslator.GetType().GetMethod("ProduceCommands", BindingFlags.Instance | BindingFlags.NonPublic);
            // ProduceCommands is also non-public and is called by reflection with no arguments.
            var commands = (System.Collections.Generic.IEnumerable<object>)produceCommands.Invoke(updateTranslator, null);

            foreach (var updateCommand in commands)
            {
                // Initialize parameters list
                var parametersDictionary = new System.Collections.Generic.Dictionary<int, object>();

                // Get command and parameters
                var dbCommand = (DbCommand)updateCommand.GetType().GetMethod("CreateCommand", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(updateCommand, new object[] { updateTranslator, parametersDictionary });

                // Each parameter is cast to SqlParameter, so a provider other than SQL Server
                // would throw here.
                foreach (SqlParameter parameter in dbCommand.Parameters)
                {
                    // Log parameter declaration
                    logStringBuilder.AppendLine(String.Format("declare {0} {1} {2}", parameter.ParameterName, parameter.SqlDbType.ToString().ToLower(), parameter.Size > 0 ? "(" + parameter.Size + ")" : ""));
                    // Log parameter value
                    logStringBuilder.AppendLine(String.Format("set {0} = '{1}'", parameter.ParameterName, parameter.SqlValue));
                }

                logStringBuilder.AppendLine();

                // Log command text
                logStringBuilder.AppendLine(dbCommand.CommandText);

                // "go" separates the batches so the log can be run as a T-SQL script.
                logStringBuilder.AppendLine("go");
                logStringBuilder.AppendLine();
            }
        }

        /// <summary>
        /// Disable table name pluralization when naming tables in the db.
        /// </summary>
        /// <param name="modelBuilder">Context is building the model for its current data</param>
        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            // With this convention removed, a class with no [Table] attribute maps to a table
            // named after the class itself.
            modelBuilder.Conventions.Remove<PluralizingTableNameConvention>();
        }

        /// <summary>
        /// Checks if the ECommerceProDataContext can establis valid database connection with the provided connection string
        /// </summary>
        /// <param name="confLoader">AppConfigLoader with database connection details</param>
        /// <returns>bool indicating if the connection has been established successfully</returns>
        public static bool CheckDbConnection(AppConfigLoader confLoader)
        {
            // This check builds its own string from the loader and does not use or change the
            // static fields.
            var builder = new SqlConnectionStringBuilder()
            {
                InitialCatalog = confLoader.InitialCatalog,
                DataSource = confLoader.DataSource,
                UserID = confLoader.UserID,
                Password = confLoader.Password,
                PersistSecurityInfo = true
            };

            // The connection is disposed when the check ends, on every path.
            SqlConnection dbConnection = new SqlConnection(builder.ConnectionString);

            try
            {
                dbConnection.Open();
                // This tests the Open flag bit rather than comparing the state for equality.
                return (dbConnection.State & System.Data.ConnectionState.Open) > 0;
            }
            catch (Exception ex) when (ex is SqlException || ex is InvalidOperationException)
            {
                // Mono's client throws InvalidOperationException for a server that is not SQL
                // Server (e.g. MariaDB's port); an invalid builder value still propagates.
                ErrorReport.LogError(ex);
                return false;
            }
            finally
            {
                dbConnection.Dispose();
            }
        }
    }
}
