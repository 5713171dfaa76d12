/*
 * Registers every application service interface with Ninject and gives each implementation its
 * data repositories as constructor arguments matched by parameter name. Each repository is a
 * GenericRepository over ECommerceProDataContext, typed to one entity, and is built by a callback
 * when the service is activated rather than once at load. Several services receive repositories
 * for the same entity, such as UserProfile or StoreItem, but each gets its own instance. The
 * kernel must load this module before any of these interfaces are requested.
 */
namespace DrateVan.Infrastructure
{
    using DrateVan.Infrastructure.Repositories;
    using DrateVan.Infrastructure.Services;
    using DrateVan.Infrastructure.Services.Payments;
    using DrateVan.Models;
    using DrateVan.Models.Chat;
    using DrateVan.Models.Common;
    using DrateVan.Models.Configuration;
    using DrateVan.Models.DBContext;
    using DrateVan.Models.Layout;
    using DrateVan.Models.Menu;
    using DrateVan.Models.Orders;
    using DrateVan.Models.Payments;
    using DrateVan.Models.Shopping_Cart;
    using DrateVan.Models.WarehousePro;

    using Ninject;
    using Ninject.Modules;

    /// <summary>
    /// Ninject calls Load when the module is loaded into a kernel, so all bindings exist before the
    /// first resolution.
    /// </summary>
    public class CustomNinjectModule : NinjectModule
    {
        #region Public Methods and Operators

        public override void Load()
        {
            // Parameter names such as "_userProfilesRepo" must match the implementation's
            // constructor parameter names exactly, because Ninject applies a ConstructorArgument
            // only to the parameter with that name. Renaming a constructor parameter without
            // changing the string here leaves that argument unmatched.
            this.Bind<IAccountsService>()
                .To<AccountsService>()
                .WithConstructorArgument(
                    "_userProfilesRepo", c => new GenericRepository<ECommerceProDataContext, UserProfile>())
                .WithConstructorArgument(
                    "_warehouseProPartnersRepo",
                    c => new GenericRepository<ECommerceProDataContext, WarehouseProPartner>())
                .WithConstructorArgument(
                    "_warehouseProUsersRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProUser>());

            // The lambda receives the activation context c but ignores it, so every activation
            // gets a fresh repository instance.
            this.Bind<IChatService>()
                .To<ChatService>()
                .WithConstructorArgument(
                    "_chatRepo", c => new GenericRepository<ECommerceProDataContext, ChatConversation>());

            // No constructor arguments are given, so Ninject satisfies MediaService's constructor
            // from the kernel's own bindings.
            this.Bind<IMediaService>()
                .To<MediaService>();

            // The menu service reads both store menu items and item groups, so it receives a
            // repository for each.
            this.Bind<IMenuService>()
                .To<MenuService>()
                .WithConstructorArgument(
                    "_storeMenuItemsRepo", c => new GenericRepository<ECommerceProDataContext, StoreMenuItem>())
                .WithConstructorArgument(
                    "_warehouseProItemsGroupsRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProItemsGroup>());

            // The nomenclatures service takes five repositories, one per WarehousePro entity type.
            // Order of the WithConstructorArgument calls does not matter, since matching is by
            // name.
            this.Bind<INomenclaturesService>()
                .To<NomenclaturesService>()
                .WithConstructorArgument(
                    "_warehouseProPartnersRepo",
                    c => new GenericRepository<ECommerceProDataContext, WarehouseProPartner>())
                .WithConstructorArgument(
                    "_warehouseProObjectsRepo",
                    c => new GenericRepository<ECommerceProDataContext, WarehouseProObject>())
                .WithConstructorArgument(
                    "_warehouseProUsersRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProUser>())
                .WithConstructorArgument(
                    "_warehouseProItemsGroupsRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProItemsGroup>())
                .WithConstructorArgument(
                    "_warehouseProCurrenciesRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProCurrency>());

            // Orders and reports receive repositories for StoreOrder, QuickOrder,
            // StorePaymentDetails and UserProfile. OrdersService also gets StoreItem, while
            // ReportsService gets StoreTracker instead.
            this.Bind<IOrdersService>()
                .To<OrdersService>()
                .WithConstructorArgument(
                    "_storeOrdersRepo", c => new GenericRepository<ECommerceProDataContext, StoreOrder>())
                .WithConstructorArgument(
                    "_storeQuickOrderRepo", c => new GenericRepository<ECommerceProDataContext, QuickOrder>())
                .WithConstructorArgument(
                    "_storePaymentDetailsRepo", c => new GenericRepository<ECommerceProDataContext, StorePaymentDetails>())
                .WithConstructorArgument(
                    "_storeItemsRepo", c => new GenericRepository<ECommerceProDataContext, StoreItem>())
                .WithConstructorArgument(
                    "_userProfilesRepo", c => new GenericRepository<ECommerceProDataContext, UserProfile>());

            // Each repository here is a separate instance from those given to OrdersService, even
            // where the entity type is the same.
            this.Bind<IReportsService>()
                .To<ReportsService>()
                .WithConstructorArgument(
                    "_storeOrdersRepo", c => new GenericRepository<ECommerceProDataContext, StoreOrder>())
                .WithConstructorArgument(
                    "_storeQuickOrderRepo", c => new GenericRepository<ECommerceProDataContext, QuickOrder>())
                .WithConstructorArgument(
                    "_storePaymentDetailsRepo", c => new GenericRepository<ECommerceProDataContext, StorePaymentDetails>())
                .WithConstructorArgument(
                    "_userProfilesRepo", c => new GenericRepository<ECommerceProDataContext, UserProfile>())
                .WithConstructorArgument(
                    "_storeTrackerRepo", c => new GenericRepository<ECommerceProDataContext, StoreTracker>());

            // The SEO service takes repositories for item groups, store items, menu items and item
            // references.
            this.Bind<ISeoService>()
                .To<SeoService>()
                .WithConstructorArgument(
                    "_warehouseProItemsGroupsRepo",
                    c => new GenericRepository<ECommerceProDataContext, WarehouseProItemsGroup>())
                .WithConstructorArgument(
                    "_storeItemsRepo", c => new GenericRepository<ECommerceProDataContext, StoreItem>())
                .WithConstructorArgument(
                    "_storeMenuItemsRepo", c => new GenericRepository<ECommerceProDataContext, StoreMenuItem>())
                .WithConstructorArgument(
                    "_storeItemsRefRepo", c => new GenericRepository<ECommerceProDataContext, StoreItemReference>());

            // The parameter names "_partnersRepo" and "_scRepo" differ from the naming in other
            // bindings, yet they must still match ShoppingCartService's constructor exactly.
            this.Bind<IShoppingCartService>()
                .To<ShoppingCartService>()
                .WithConstructorArgument(
                    "_userProfilesRepo", c => new GenericRepository<ECommerceProDataContext, UserProfile>())
                .WithConstructorArgument(
                    "_partnersRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProPartner>())
                .WithConstructorArgument(
                    "_storeItemsRepo", c => new GenericRepository<ECommerceProDataContext, StoreItem>())
                .WithConstructorArgument(
                    "_scRepo", c => new GenericRepository<ECommerceProDataContext, ShoppingCartEntry>());

            // The layout configuration service takes only one repository, typed to
            // StoreLayoutConfiguration.
            this.Bind<IStoreLayoutConfigurationService>()
                .To<StoreLayoutConfigurationService>()
                .WithConstructorArgument(
                    "_storeLayoutConfRepo",
                    c => new GenericRepository<ECommerceProDataContext, StoreLayoutConfiguration>());

            // The store service takes the most repositories of any binding: seven, spanning store
            // items, references, lots, stores, VAT groups, currencies and menu items.
            this.Bind<IStoreService>()
                .To<StoreService>()
                .WithConstructorArgument(
                    "_storeItemsRepo", c => new GenericRepository<ECommerceProDataContext, StoreItem>())
                .WithConstructorArgument(
                    "_storeItemsRefRepo", c => new GenericRepository<ECommerceProDataContext, StoreItemReference>())
                .WithConstructorArgument(
                    "_storeLotsRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProLot>())
                .WithConstructorArgument(
                    "_wpStoreRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProStore>())
                .WithConstructorArgument(
                    "_vatGroupsRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProVatGroup>())
                .WithConstructorArgument(
                    "_currenciesRepo", c => new GenericRepository<ECommerceProDataContext, WarehouseProCurrency>())
                .WithConstructorArgument(
                    "_storeMenuRepo", c => new GenericRepository<ECommerceProDataContext, StoreMenuItem>());

            // The payments service gets its configuration and payment details from two separate
            // repositories.
            this.Bind<IPaymentsService>()
                .To<PaymentsService>()
                .WithConstructorArgument(
                    "_storePaymentConfigurationsRepo",
                    c => new GenericRepository<ECommerceProDataContext, StorePaymentsConfiguration>())
                .WithConstructorArgument(
                    "_storePaymentDetailsRepo", c => new GenericRepository<ECommerceProDataContext, StorePaymentDetails>());

            // The layout service takes a repository of StorePage entities under the name
            // "_storePages", without the "Repo" suffix used elsewhere.
            this.Bind<ILayoutService>()
                .To<LayoutService>()
                .WithConstructorArgument(
                    "_storePages", c => new GenericRepository<ECommerceProDataContext, StorePage>());
        }
        #endregion
    }
}
