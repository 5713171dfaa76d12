using Telbebex.Common;
using static Telbebex.Common.CommonModule;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models;
using DrateVan.Models.Configuration;
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using System;
using System.Configuration;
using System.Linq;
using System.Web;
using WebMatrix.WebData;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>
    /// Abstraction for the shoppin cart service (reading and saving cart data)
    /// </summary>
    public interface IShoppingCartService
    {
        /// <summary>
        /// Get the current user shopping cart
        /// </summary>
        /// <returns>Shopping cart</returns>
        ShoppingCart GetShoppingCart(string userName = "");

        void SetShoppingCart(ShoppingCart cart);

        /// <summary>
        /// Add item to the shopping cart
        /// </summary>
        /// <param name="qtty">Item quantity</param>
        /// <param name="warehouseProItem">>Item to add</param>
        void AddToCart(int qtty, StoreItem warehouseProItem, WarehouseProLot lot);

        /// <summary>
        /// Update shoppig cart item
        /// </summary>
        /// <param name="itemID">Shopping cart item ID</param>
        /// <param name="qtty">New quantity</param>
        void UpdateCartItem(int itemID, int qtty);

        /// <summary>
        /// Remove item from the cart
        /// </summary>
        /// <param name="itemID">Shopping cart item ID</param>
        /// <returns>Information whether the operation was successfull or not</returns>
        bool RemoveCartItem(int itemID);

        /// <summary>
        /// Empty the entire cart (remove all items)
        /// </summary>
        void ReleaseShoppingCart();

        /// <summary>
        /// Reload the shopping cart prices. This is used in case of changed price group.
        /// </summary>
        /// <returns>Current shopping cart instance with the new prices in it</returns>
        ShoppingCart ReloadShoppingCartPrices(GoodPriceGroup priceGroup);
    }

    /// <summary>
    /// Implementation of the shopping cart service
    /// It is used with DI and sets up all the dependencies
    /// </summary>
    public class ShoppingCartService : IShoppingCartService
    {
        /// <summary>
        /// Various repositories if needed
        /// </summary>
        private IGenericRepository<UserProfile> userProfilesRepo;
        private IGenericRepository<WarehouseProPartner> partnersRepo;
        private IGenericRepository<StoreItem> storeItemsRepo;
        private IGenericRepository<ShoppingCartEntry> scRepo;

        /// <summary>
        /// Current shopping cart instance
        /// </summary>
        private ShoppingCart cart;

        /// <summary>
        /// Generates unique ID for every user
        /// </summary>
        /// <returns>Unique identifier for the current user</returns>
        protected Guid UserID
        {
            get
            {
                HttpCookie shoppingCartCookie =
                     HttpContext.Current.Request.Cookies[ShoppingCartKeyCookieName];

                Guid shoppingCartKey;

                if (shoppingCartCookie != null)
                {
                    // Throws if the cookie value is not a valid Guid string; an empty or tampered
                    // cookie fails here rather than starting a new cart.
                    shoppingCartKey = new Guid(shoppingCartCookie.Value);
                }
                else
                {
                    // A first visit gets a fresh key, and the cookie is only written to the
                    // response, so every read of UserID in this same request without the cookie
                    // returns a different Guid.
                    shoppingCartKey = Guid.NewGuid();
                    // Convert.ToInt32 returns 0 for a missing setting, so the cookie would then
                    // expire immediately.
                    int expireDays = Convert.ToInt32(
                        ConfigurationManager.AppSettings["ShoppingCartCookieExpiresInDays"]);

                    HttpCookie cookie = new HttpCookie(
                        ShoppingCartKeyCookieName, shoppingCartKey.ToString());

                    cookie.Expires = DateTime.Now.AddDays(expireDays);
                    HttpContext.Current.Response.Cookies.Add(cookie);
                }

                return shoppingCartKey;
            }
        }

        /// <summary>
        /// Saves the current cart to DB
        /// </summary>
        /// <param name="cart">Shopping cart to save</param>
        /// <returns>Information whether the operation was succesfull or not</returns>
        private bool SaveCartToDB(ShoppingCart cart)
        {
            string content = cart.SerializeToJson();
            // UserID is read inside the lambda, so on a first visit each evaluation can produce a
            // new Guid and set another cookie.
            ShoppingCartEntry entry = scRepo.FindBy(x => x.UserID.Equals(UserID))
                                                            .FirstOrDefault();

            //if there is an entry update its content
            if (entry != null)
            {
                entry.ShoppingCartContent = content;
            }
            else //else create a new entry and add it to the database
            {
                // The expiry uses the same setting as the cookie so the database row and the
                // browser key age out together.
                entry = new ShoppingCartEntry();

                int expireDays = Convert.ToInt32(
                        ConfigurationManager.AppSettings["ShoppingCartCookieExpiresInDays"]);

                entry.UserID = UserID;
                entry.ShoppingCartContent = content;
                entry.DateCreated = DateTime.Now;
                entry.ExpirationDate = DateTime.Now.AddDays(expireDays);

                scRepo.Add(entry);
            }

            // The result reports whether the save worked, but the public callers ignore it, so a
            // failed save leaves only the session copy.
            return scRepo.Save();
        }

        /// <summary>
        /// Restore the shopping cart cstate
        /// </summary>
        /// <returns>Deserealized shopping cart</returns>
        private ShoppingCart RestoreShoppingCart()
        {
            ShoppingCartEntry entry = scRepo.FindBy(x => x.UserID.Equals(UserID))
                                                            .FirstOrDefault();

            //deserialize the shopping cart
            if (entry == null)
            {
                // No stored entry means an empty cart rather than null, so callers never need a
                // null check.
                return new ShoppingCart();
            }
            else
            {
                return ShoppingCart.DeserializeFromJson(entry.ShoppingCartContent);
            }
        }

        /// <summary>
        /// Remove the shopping cart entry from the database for current user
        /// </summary>
        /// <returns>Information whether the operation was successful or not</returns>
        private bool RemoveShoppingCartEntry()
        {
            ShoppingCartEntry entry = scRepo.FindBy(x => x.UserID.Equals(UserID))
                                                            .FirstOrDefault();

            if (entry != null)
            {
                scRepo.Delete(entry);
                return scRepo.Save();
            }

            // Nothing to delete counts as success.
            return true;
        }

        /// <summary>
        /// Returns the discount for given user ID
        /// </summary>
        /// <param name="userID">User identifier</param>
        /// <returns>User membership discount</returns>
        private decimal GetUserDiscount(int userID)
        {
            //if the user is not logged in return 0
            if (userID == -1)
            {
                // -1 marks an anonymous user, so no profile lookup is made.
                return 0.0M;
            }

            UserProfile profile = userProfilesRepo
                .FindBy(x => x.UserId == userID)
                .Select(x => x).FirstOrDefault();

            if (profile != null)
            {
                WarehouseProPartner partner = partnersRepo
                    .FindBy(x => x.ID == profile.PartnerID)
                    .Select(x => x).FirstOrDefault();

                if (partner != null)
                {
                    // A partner discount is returned as stored; no profile or no partner both give
                    // 0.
                    return Convert.ToDecimal(partner.Discount);
                }
                else
                {
                    return 0.0M;
                }
            }
            else
            {
                return 0.0M;
            }
        }

        /// <summary>
        /// Shopping Cart Cookie name accessor
        /// </summary>
        public string ShoppingCartKeyCookieName
        {
            get
            {
                return "ECPShoppingCart";
            }
        }

        /// <summary>
        /// Shopping Cart Session name accessor
        /// </summary>
        public string ShoppingCartSessionName
        {
            get
            {
                return "ShoppingCart";
            }
        }

        /// <summary>
        /// Sets the current user shopping cart
        /// </summary>
        /// <param name="cart">Shoppig cart object</param>
        public void SetShoppingCart(ShoppingCart cart)
        {
            //if the user is logged in get the user discount, else set it to 0
            cart.Discount = WebSecurity.IsAuthenticated ? GetUserDiscount(WebSecurity.CurrentUserId) : 0.0M;
            // The session holds the same instance that callers change, so edits appear without
            // another Set call.
            HttpContext.Current.Session[this.ShoppingCartSessionName] = cart;
        }

        /// <summary>
        /// Gets the current user shopping cart
        /// </summary>
        /// <returns>Shoppig cart object</returns>
        public ShoppingCart GetShoppingCart(string userName = "")
        {
            ShoppingCart retVal;

            // Session is checked first; the database is read only when the session has no cart,
            // such as on a new session or after ReleaseShoppingCart.
            if (HttpContext.Current.Session[this.ShoppingCartSessionName] == null)
            {
                //if there is no session for the cart restore it from the database
                retVal = this.RestoreShoppingCart();

                this.SetShoppingCart(retVal);
            }
            else
            {
                retVal = (ShoppingCart)HttpContext.Current.Session[this.ShoppingCartSessionName];
            }

            // Currency is reset on every read, so a cart saved under another default currency
            // takes the current one.
            retVal.Currency = StoreConfiguration.Configuration.DefaultCurrency;
            //if username is passed as a param return the shopping cart with correct user discount
            if (!string.IsNullOrEmpty(userName))
            {
                // An explicit user name overrides the discount set from the logged-in user; an
                // unknown name is expected to give -1 and so a zero discount.
                retVal.Discount = GetUserDiscount(WebSecurity.GetUserId(userName));
            }

            return retVal;
        }

        /// <summary>
        /// Set the dependencies for the service
        /// </summary>
        public ShoppingCartService(IGenericRepository<UserProfile> _userProfilesRepo,
            IGenericRepository<WarehouseProPartner> _partnersRepo,
            IGenericRepository<StoreItem> _storeItemsRepo,
            IGenericRepository<ShoppingCartEntry> _scRepo)
        {
            this.userProfilesRepo = _userProfilesRepo;
            this.partnersRepo = _partnersRepo;
            this.storeItemsRepo = _storeItemsRepo;
            this.scRepo = _scRepo;

            // The cart is loaded once per service instance, so every method works on the session
            // object held at construction time.
            cart = this.GetShoppingCart("");
        }

        /// <summary>
        /// Add item to the shopping cart
        /// </summary>
        /// <param name="qtty">Item quantity</param>
        /// <param name="warehouseProItem">>Item to add</param>
        public void AddToCart(int qtty, StoreItem warehouseProItem, WarehouseProLot lot)
        {
            // The item is added in the store's default currency, whatever currency the cart had
            // before.
            cart.AddItem(qtty, StoreConfiguration.Configuration.DefaultCurrency,
                StoreConfiguration.Configuration.DefaultCurrencyID,
                warehouseProItem, lot);
            //save the cart to the persistent storage
            SaveCartToDB(cart);
        }

        /// <summary>
        /// Update shoppig cart item
        /// </summary>
        /// <param name="itemID">Shopping cart item ID</param>
        /// <param name="qtty">New quantity</param>
        public void UpdateCartItem(int itemID, int qtty)
        {
            cart.UpdateItem(itemID, qtty);
            //save the cart to the persistent storage
            SaveCartToDB(cart);
        }

        /// <summary>
        /// Remove item from the cart
        /// </summary>
        /// <param name="itemID">Shopping cart item ID</param>
        /// <returns>Information whether the operation was successfull or not</returns>
        public bool RemoveCartItem(int itemID)
        {
            // The cart is saved even when nothing was removed, and the removal result is returned
            // on its own.
            bool retVal = cart.RemoveItem(itemID);
            //save the cart to the persistent storage
            SaveCartToDB(cart);
            return retVal;
        }

        /// <summary>
        /// Empty the entire cart (remove all items)
        /// </summary>
        public void ReleaseShoppingCart()
        {
            //empty the cart
            cart.Empty();
            //remove the session cart
            HttpContext.Current.Session[ShoppingCartSessionName] = null;
            //remove the cookie
            HttpCookie cookie = new HttpCookie(ShoppingCartKeyCookieName, "");
            //expire the cookie yesterday...
            cookie.Expires = DateTime.Now.AddDays(-1d);
            // An expired cookie with the same name makes the browser drop the key, so the next
            // visit gets a new Guid.
            HttpContext.Current.Response.Cookies.Add(cookie);
            //cleat the entry in the database
            RemoveShoppingCartEntry();
        }

        public ShoppingCart ReloadShoppingCartPrices(GoodPriceGroup priceGroup)
        {
            // Only the price group of each item is set; nothing is saved to the database, so a
            // restored cart holds the stored prices.
            foreach (var item in cart.Items)
            {
                item.WarehouseProItem.PriceGroup = priceGroup;
            }

            return cart;
        }
    }
}
