/*
 * Handles store orders end to end: placing a cart as a standard order or a quick order, editing,
 * soft-deleting and re-statusing orders, and building admin and customer reports. Placing a
 * standard order first writes a matching order into the warehouse system through
 * SaveWarehouseProOrder, which builds one operation row per cart item with
 * AddWarehouseProOperationData. Only if that succeeds are the local order and its payment record
 * saved, after which a notification email is sent. The quick order path saves locally first and
 * deletes the quick order again if the warehouse save fails. The saved order's ID reaches later
 * steps through the OrderID session value, and the report methods join orders, payment details and
 * user profiles in memory.
 */
namespace DrateVan.Infrastructure.Services
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Transactions;
    using System.Web;
    using System.Web.Mvc;

    using WebMatrix.WebData;

    using Telbebex.Operations;
    using Telbebex.Data;

    using DrateVan.Infrastructure.Repositories;
    using DrateVan.Models;
    using DrateVan.Models.Common;
    using DrateVan.Models.Configuration;
    using DrateVan.Models.DBContext;
    using DrateVan.Models.Orders;
    using DrateVan.Models.Payments;
    using DrateVan.Models.Shopping_Cart;
    using DrateVan.Models.ViewModels;
    using DrateVan.Models.WarehousePro;
    using Resources;

    /// <summary>
    /// Class OrdersService.
    /// </summary>
    public class OrdersService : IOrdersService
    {
        /// <summary>
        /// The store orders repo.
        /// </summary>
        private IGenericRepository<StoreOrder> storeOrdersRepo;

        /// <summary>
        /// The store quick order repo.
        /// </summary>
        private IGenericRepository<QuickOrder> storeQuickOrderRepo;

        /// <summary>
        /// The store payment details repo.
        /// </summary>
        private IGenericRepository<StorePaymentDetails> storePaymentDetailsRepo;

        /// <summary>
        /// The store items repo.
        /// </summary>
        private IGenericRepository<StoreItem> storeItemsRepo;

        /// <summary>
        /// The user profiles repo.
        /// </summary>
        private IGenericRepository<UserProfile> userProfilesRepo;

        // ReSharper disable InconsistentNaming
        // ReSharper disable IdentifierTypo

        /// <summary>
        /// Initializes a new instance of the <see cref="OrdersService"/> class.
        /// </summary>
        /// <param name="_storeOrdersRepo">The _store orders repo.</param>
        /// <param name="_storeQuickOrderRepo">The _store quick order repo.</param>
        /// <param name="_storePaymentDetailsRepo">The _store payment details repo.</param>
        /// <param name="_storeItemsRepo">The _store items repo.</param>
        /// <param name="_userProfilesRepo">The _user profiles repo.</param>
        public OrdersService(
            IGenericRepository<StoreOrder> _storeOrdersRepo,
            IGenericRepository<QuickOrder> _storeQuickOrderRepo,
            IGenericRepository<StorePaymentDetails> _storePaymentDetailsRepo,
            IGenericRepository<StoreItem> _storeItemsRepo,
            IGenericRepository<UserProfile> _userProfilesRepo)
        {
            // Each repository is kept for the life of the service; the methods below read and save
            // through them and never replace them.
            this.storeOrdersRepo = _storeOrdersRepo;
            this.storeQuickOrderRepo = _storeQuickOrderRepo;
            this.storePaymentDetailsRepo = _storePaymentDetailsRepo;
            this.storeItemsRepo = _storeItemsRepo;
            this.userProfilesRepo = _userProfilesRepo;
        }

        /// <summary>
        /// Saves the warehouse pro order.
        /// </summary>
        /// <param name="partnerID">The partner ID.</param>
        /// <param name="cart">The cart.</param>
        /// <param name="docNote">The document note.</param>
        /// <param name="exchangeRate">The exchange rate.</param>
        /// <returns>System.Boolean.</returns>
        private bool SaveWarehouseProOrder(
            int partnerID,
            ShoppingCart cart,
            string docNote,
            double exchangeRate)
        {
            // Configuration and database are filled inside the try, so a failure to read the
            // config file, build the database object or load configuration from it is logged and
            // returned as false instead of thrown.
            Telbebex.Setup.Configuration configuration;
            Database database;

            try
            {
                // The config path is resolved against the web application's root through the
                // current HTTP context, so this method needs a live request.
                configuration = new Telbebex.Setup.Configuration(HttpContext.Current.Server.MapPath("~/Config/App.config"));
                database = new Database(
                    ECommerceProDataContext.DataSource,
                    ECommerceProDataContext.UserID,
                    ECommerceProDataContext.Password,
                    ECommerceProDataContext.InitialCatalog,
                    Database.DatabaseTypes.SQLServer);

                // Load reads further settings from the database; its Lot value decides below
                // whether lot fields are copied into each row.
                configuration.Load(database);
            }
            catch (Exception ex)
            {
                ErrorReport.LogError(ex);
                return false;
            }

            // The same database object is passed for both database arguments of the order.
            var warehouseProOrder = new Order(database, database, configuration);

            // PartnerID comes from the caller, while the object and operator IDs are the store
            // defaults.
            warehouseProOrder.PartnerID = partnerID;
            warehouseProOrder.ObjectID = StoreConfiguration.Configuration.DefaultObjectID;
            warehouseProOrder.OperatorID = StoreConfiguration.Configuration.DefaultOperatorID;
            warehouseProOrder.DocNote = docNote;
            // The document date keeps only today's date, with the time of day cut off.
            warehouseProOrder.DocDate = DateTime.Now.Date;

            // Each cart item becomes one operation row, and the cart-wide discount and the single
            // exchange rate are applied to every row alike.
            foreach (ShoppingCartItem cartItem in cart.Items)
            {
                var orderData = this.AddWarehouseProOperationData(
                                    cartItem,
                                    configuration.Lot,
                                    cart.Discount,
                                    exchangeRate);

                warehouseProOrder.AddOperationRow(orderData);
            }

            // Validation runs before Save, so an order that fails it is logged and never reaches
            // Save.
            if (!warehouseProOrder.Validate())
            {
                ErrorReport.LogMessage("Warehouse Pro Order operation validation failed!");
                return false;
            }

            try
            {
                // The result of Save is returned as it is; only an exception from it is logged
                // here.
                return warehouseProOrder.Save();
            }
            catch (Exception ex)
            {
                ErrorReport.LogError(ex);
                return false;
            }
        }

        /// <summary>
        /// Adds the warehouse pro operation data.
        /// </summary>
        /// <param name="cartItem">The cart item.</param>
        /// <param name="hasLots">if set to <c>true</c> [has lots].</param>
        /// <param name="discount">The discount.</param>
        /// <param name="exchangeRate">The exchange rate.</param>
        /// <returns>OperationData.</returns>
        private OperationData AddWarehouseProOperationData(ShoppingCartItem cartItem, bool hasLots, decimal discount, double exchangeRate)
        {
            // Fills one operation row from the warehouse item behind the cart line, with prices in
            // the item's currency and the rate supplied by the caller.
            var orderData = new OperationData();

            orderData.GoodID = cartItem.WarehouseProItem.ID;
            orderData.Code = cartItem.WarehouseProItem.Code;
            orderData.Name = cartItem.WarehouseProItem.Name;
            orderData.Barcode1 = cartItem.WarehouseProItem.BarCode1;
            orderData.Catalog1 = cartItem.WarehouseProItem.Catalog1;
            orderData.VATValue = cartItem.WarehouseProItem.Vat;
            // Ratio is fixed at 1, and Quantity is the cart quantity converted to double, e.g. a
            // quantity of 3 becomes 3.0.
            orderData.Ratio = 1;
            orderData.Measure = cartItem.WarehouseProItem.Measure1;
            orderData.Quantity = (double)cartItem.Qtty;
            orderData.PriceIn = cartItem.WarehouseProItem.PriceInCurrency;
            orderData.PriceOut = cartItem.WarehouseProItem.PriceOutCurrency;
            // The discount is a cart-wide figure converted from decimal to double, so every row of
            // the order gets the same value.
            orderData.Discount = Convert.ToDouble(discount);
            orderData.Currency = cartItem.WarehouseProItem.Currency;
            orderData.CurrencyID = cartItem.WarehouseProItem.CurrencyID;
            orderData.CurrencyRate = exchangeRate;
            orderData.IsRecipe = Convert.ToBoolean(cartItem.WarehouseProItem.IsRecipe);
            // FixedPrice is always filled from PriceOut2, whatever the item type.
            orderData.FixedPrice = cartItem.WarehouseProItem.PriceOut2;

            // Only item Type 0 gives a row without a fixed price; any other value, e.g. 1 or 2,
            // sets IsFixedPrice to true.
            if (cartItem.WarehouseProItem.Type == 0)
            {
                orderData.IsFixedPrice = false;
            }
            else
            { 
                orderData.IsFixedPrice = true;
            }

            // Lot fields are copied only when the warehouse configuration uses lots, and then the
            // cart line's Lot must be set, since it is read without a null check.
            if (hasLots)
            {
                orderData.LotID = cartItem.Lot.LotID;
                orderData.Lot = cartItem.Lot.Lot;
                orderData.SerialNo = cartItem.Lot.SerialNo;
                orderData.Location = cartItem.Lot.Location;
            }

            return orderData;
        }

        /// <summary>
        /// Sends the order notification email.
        /// </summary>
        /// <param name="order">The order.</param>
        /// <param name="cart">The cart.</param>
        /// <param name="paymentDetails">The payment details.</param>
        /// <param name="usrProfile">The usr profile.</param>
        private void SendOrderNotificationEmail(
            StoreOrder order,
            ShoppingCart cart,
            StorePaymentDetails paymentDetails,
            UserProfile usrProfile)
        {
            // The template is filled by position: order number, cart as HTML, total and total with
            // VAT and discount as two-decimal text (12.5 becomes "12.50"), currency, payment
            // processor name, then user name, address, email and phone. The user fields are
            // HTML-encoded before insertion, while the cart HTML is inserted as ToHtml produced
            // it.
            var messageBody = string.Format(
                EmailTemplatesManager.GetTemplateData("Order.Notification.html"),
                order.OrderNumber,
                cart.ToHtml(),
                cart.Total.ToString("0.00"),
                cart.TotalWithVatAndDiscount.ToString("0.00"),
                cart.Currency,
                paymentDetails.PaymentProcessorName,
                HttpUtility.HtmlEncode(usrProfile.UserName),
                HttpUtility.HtmlEncode(usrProfile.Address),
                HttpUtility.HtmlEncode(usrProfile.Email),
                HttpUtility.HtmlEncode(usrProfile.Phone));

            var mailer = new CustomMailer();
            // The mail goes to the email in the customer's profile, with the order-details subject
            // from the resource dictionary.
            var config = mailer.Init(
                        Models.Configuration.StoreConfiguration.Configuration,
                        Dictionary.strMessageOrderDetailsEmailSubject,
                        messageBody,
                        usrProfile.Email,
                        true);

            // A failed send is only logged through the mailer's exception info; the order is
            // already saved and the caller is not told.
            if (!mailer.SendMail(
                config,
                VelvaZo.Mailer.MailTextFormat.Html))
            {
                ErrorReport.LogError(mailer.ExceptionInfo);
            }
        }

        /// <summary>
        /// Initializes the order statuses combo.
        /// </summary>
        /// <param name="status">The status.</param>
        /// <returns>List&lt;SelectListItem&gt;.</returns>
        private List<SelectListItem> InitializeOrderStatusesCombo(byte status)
        {
            // One item is added per OrderStatus value that the switch lists, in enum order, and
            // the item whose numeric value equals status is marked selected. For example, status 2
            // selects whichever listed member has value 2, and a status matching no listed member
            // leaves nothing selected.
            List<SelectListItem> ret = new List<SelectListItem>();

            foreach (var item in Enum.GetValues(typeof(OrderStatus)).Cast<OrderStatus>())
            {
                bool itemSelected = status == (int)item;
                switch (item)
                {
                    case OrderStatus.Processed:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strOrderStatusProcessed,
                                Value = Convert.ToByte(OrderStatus.Processed).ToString(),
                                Selected = itemSelected
                            });
                        break;

                    case OrderStatus.NotProcessed:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strOrderStatusNotProcessed,
                                Value = Convert.ToByte(OrderStatus.NotProcessed).ToString(),
                                Selected = itemSelected
                            });
                        break;

                    case OrderStatus.Processing:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strOrderStatusProcessing,
                                Value = Convert.ToByte(OrderStatus.Processing).ToString(),
                                Selected = itemSelected
                            });
                        break;
                    case OrderStatus.Canceled:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strOrderStatusCanceled,
                                Value = Convert.ToByte(OrderStatus.Canceled).ToString(),
                                Selected = itemSelected
                            });
                        break;
                    // Enum members not listed above add no item.
                    default:
                        break;
                }
            }

            return ret;
        }

        /// <summary>
        /// Initializes the payment types combo.
        /// </summary>
        /// <param name="paymentType">Type of the payment.</param>
        /// <returns>List&lt;SelectListItem&gt;.</returns>
        private List<SelectListItem> InitializePaymentTypesCombo(byte paymentType)
        {
            // Builds the payment method list the same way as the order status list: one item per
            // listed PaymentProcessor_ member, with its byte value as text in Value and the item
            // matching paymentType selected; members without a case are skipped.
            List<SelectListItem> ret = new List<SelectListItem>();

            foreach (var item in Enum.GetValues(typeof(PaymentProcessor_)).Cast<PaymentProcessor_>())
            {
                bool itemSelected = paymentType == (int)item;
                switch (item)
                {
                    // The two online processors use fixed display names, while the other methods
                    // take localized text from the resource dictionary.
                    case PaymentProcessor_.Epay:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = "EPay.BG",
                                Value = Convert.ToByte(PaymentProcessor_.Epay).ToString(),
                                Selected = itemSelected
                            });
                        break;

                    case PaymentProcessor_.Paypal:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = "Paypal",
                                Value = Convert.ToByte(PaymentProcessor_.Paypal).ToString(),
                                Selected = itemSelected
                            });
                        break;

                    case PaymentProcessor_.PaymentOnDelivery:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strPaymentOnDelivery,
                                Value = Convert.ToByte(PaymentProcessor_.PaymentOnDelivery).ToString(),
                                Selected = itemSelected
                            });
                        break;

                    case PaymentProcessor_.PaymentByBank:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strPaymentByBank,
                                Value = Convert.ToByte(PaymentProcessor_.PaymentByBank).ToString(),
                                Selected = itemSelected
                            });
                        break;

                    case PaymentProcessor_.PaymentInPlace:
                        ret.Add(
                            new SelectListItem()
                            {
                                Text = Dictionary.strPaymentInPlace,
                                Value = Convert.ToByte(PaymentProcessor_.PaymentInPlace).ToString(),
                                Selected = itemSelected
                            });
                        break;
                }
            }

            return ret;
        }

        /// <summary>
        /// Gets or sets IOrdersService.OrderID.
        /// </summary>
        /// <value>The order ID.</value>
        public int OrderID
        {
            get
            {
                // The order ID lives in the session under the key orderID, so it belongs to one
                // user session and lasts across requests; reading it before a value has been
                // stored throws.
                if (HttpContext.Current.Session["orderID"] == null)
                {
                    throw new ApplicationException("OrderID is null!");
                }

                // The session holds the value boxed as object, so it is unboxed back to int.
                return (int)HttpContext.Current.Session["orderID"];
            }

            set
            {
                // Setting stores the value for the current session; SaveOrder sets it right after
                // the order row is saved.
                HttpContext.Current.Session["orderID"] = value;
            }
        }

        /// <summary>
        /// Saves the order.
        /// </summary>
        /// <param name="userID">The user ID.</param>
        /// <param name="paymentDetails">The payment details.</param>
        /// <param name="deliveryDetails">The delivery details.</param>
        /// <param name="includeShippingPriceInTotal">if set to <c>true</c> [include shipping price in total].</param>
        /// <param name="cart">The cart.</param>
        /// <returns>OperationStatus.</returns>
        public OperationStatus SaveOrder(
            int userID,
            StorePaymentDetails paymentDetails,
            DeliveryDetails deliveryDetails,
            bool includeShippingPriceInTotal,
            ShoppingCart cart)
        {
            // status starts as success and is set to false by the first failing step; a failed
            // cart validation returns the validator's own status instead.
            OperationStatus status = new OperationStatus() { Status = true };
            StoreOrder newOrder = new StoreOrder();

            // verifies if cart contents are valid
            OperationStatus validationStatus = cart.ValidateShoppingCart();

            if (!validationStatus.Status)
            {
                return validationStatus;
            }

            // gets the user PartnerID
            UserProfile usrProfile = this.userProfilesRepo.FindBy(x => x.UserId == userID).First();

            // Generates an Order number for each Order
            if (this.storeOrdersRepo.GetAll().Any())
            {
                // The next order number is one above the highest existing one, counting deleted
                // orders too since GetAll is not filtered, e.g. existing numbers 1, 2 and 7 give
                // 8; an empty table starts at 1. The profile lookup above uses First, so a userID
                // without a profile throws before this point.
                newOrder.OrderNumber = storeOrdersRepo.GetAll().ToList().Max(x => x.OrderNumber) + 1;
            }
            else
            {
                newOrder.OrderNumber = 1;
            }

            // sets the order payment description
            paymentDetails.Description = string.Format(Dictionary.strOrdersDescriptionFormat, newOrder.OrderNumber);
            // The same description text serves as the warehouse document note, so both records
            // carry the same order number wording.
            var orderDocNote = paymentDetails.Description;

            // The warehouse order is written before anything is stored locally; if it fails, the
            // method returns with the warehouse error message and no local order or payment has
            // been saved.
            status.Status = this.SaveWarehouseProOrder(
                                        usrProfile.PartnerID,
                                        cart,
                                        orderDocNote,
                                        WarehouseProConfiguration.ExchangeRate);

            if (!status.Status)
            {
                status.Message = Dictionary.strAlertSaveWarehouseProOrderError;
                return status;
            }

            // saves the new order to the databases
            newOrder.OrderRealTime = DateTime.Now;
            // The cart is kept twice on the order: as its ToString text and, below, as serialized
            // XML.
            newOrder.ShoppingCartContent = cart.ToString();
            // New orders start as not processed, and their payments as open.
            newOrder.Status = (byte)OrderStatus.NotProcessed;
            newOrder.DeliveryCountry = deliveryDetails.DeliveryCountry;
            newOrder.DeliveryCity = deliveryDetails.DeliveryCity;
            newOrder.DeliveryPostCode = deliveryDetails.DeliveryPostCode;
            newOrder.DeliveryAddress = deliveryDetails.DeliveryAddress;
            newOrder.DeliveryMethod = deliveryDetails.DeliveryMethod;
            newOrder.ShoppingCartSerialized = cart.SerializeToXml();
            newOrder.UserID = userID;
            newOrder.IsDeleted = false;
            // Add only stages the order; it is written by Save inside the transaction scope below.
            storeOrdersRepo.Add(newOrder);

            // orderID stays -1 until the order save succeeds. If that save throws, no payment is
            // stored.
            int orderID = -1;
            // The order and payment saves run in one ReadCommitted TransactionScope, which joins
            // an ambient transaction if there is one.
            using (TransactionScope transactionScope =
               new TransactionScope(
               TransactionScopeOption.Required,
               new TransactionOptions { IsolationLevel = System.Transactions.IsolationLevel.ReadCommitted }))
            {
                try
                {
                    // If the order save throws, the method returns from inside the scope without
                    // calling Complete, so the scope is disposed uncompleted.
                    storeOrdersRepo.Save();
                    // The new order's ID is read from the saved entity. It goes into the
                    // session so the payment steps that follow can find this order.
                    orderID = newOrder.ID;
                    this.OrderID = orderID;
                }
                catch (Exception ex)
                {
                    status.Status = false;
                    status.Message = ex.Message;
                    ErrorReport.LogError(ex);
                    return status;
                }

                // stores the new order payment into database
                if (this.storePaymentDetailsRepo.GetAll().Any())
                {
                    // The proforma invoice number is one above that of the last payment row as
                    // returned by GetAll, e.g. a last row numbered 41 gives 42; an empty table
                    // starts at 1.
                    paymentDetails.ProformaInvoiceNumber = storePaymentDetailsRepo.GetAll().ToList().Last().ProformaInvoiceNumber + 1;
                }
                else
                {
                    paymentDetails.ProformaInvoiceNumber = 1;
                }

                // The payment is linked to the order ID read after the order save.
                paymentDetails.OrderID = orderID;
                // Total starts from the cart total with VAT and discount, in the store's default
                // currency.
                paymentDetails.Total = cart.TotalWithVatAndDiscount;
                paymentDetails.Currency = StoreConfiguration.Configuration.DefaultCurrency;

                // Shipping is added only when the caller asks for it and the nullable
                // ShippingPrice has a value, e.g. 100.00 plus 8.50 shipping gives 108.50.
                if (includeShippingPriceInTotal)
                {
                    if (paymentDetails.ShippingPrice != null)
                    {
                        paymentDetails.Total += paymentDetails.ShippingPrice.Value;
                    }
                }

                paymentDetails.Status = (byte)PaymentStatus.Open;
                paymentDetails.Description = string.Format(Dictionary.strOrdersDescriptionFormat, newOrder.OrderNumber);
                // Discount is stored as an amount, the cart's percentage divided by 100 times
                // cart.Total, e.g. 10 and 250.00 give 25.00.
                paymentDetails.Discount = cart.Discount/100 * cart.Total;

                this.storePaymentDetailsRepo.Add(paymentDetails);

                try
                {
                    // A payment save failure is recorded in status and logged, but does not leave
                    // the scope early.
                    storePaymentDetailsRepo.Save();
                }
                catch (Exception ex)
                {
                    status.Status = false;
                    status.Message = ex.Message;
                    ErrorReport.LogError(ex);
                }

                // Complete is called even when the payment save threw. Failure is reported only
                // through status.Status and status.Message, so callers must check the returned
                // status.
                transactionScope.Complete();
            }

            // Send order notification email to store.
            if (status.Status)
            {
                // Only a fully successful save sets the confirmation message and sends the email,
                // so the message from a failed payment save is kept.
                status.Message = Dictionary.strMessageOrderConfirmed;

                this.SendOrderNotificationEmail(newOrder, cart, paymentDetails, usrProfile);
            }

            return status;
        }

        /// <summary>
        /// Changes the order status.
        /// </summary>
        /// <param name="orderId">The order id.</param>
        /// <param name="status">The status.</param>
        public void ChangeOrderStatus(int orderId, OrderStatus status)
        {
            // First throws when no order has this ID; the status is stored as its byte value.
            StoreOrder order = this.storeOrdersRepo.FindBy(x => x.ID == orderId).First();
            order.Status = (byte)status;
            this.storeOrdersRepo.Save();
        }

        /// <summary>
        /// Updates the status for an order.
        /// </summary>
        /// <param name="model">The ReportViewModel in which the order for editing is. </param>
        /// <returns><c>true</c> if the order was updated; otherwise, <c>false</c>.</returns>
        public bool UpdateOrder(ReportViewModel model)
        {
            // Only the first item of the model's report is read, and its order and payment IDs
            // select the stored rows to change.
            var orderForEditing = model.Report[0];

            StoreOrder order = storeOrdersRepo.FindBy(x => x.ID == orderForEditing.OrderDetails.ID).First();
            StorePaymentDetails paymentDetails =
                this.storePaymentDetailsRepo.FindBy(x => x.ID == orderForEditing.PaymentDetails.ID).First();

            //// Order
            order.Status = orderForEditing.OrderDetails.Status;
            // Along with Status above, the delivery fields are copied from the edited model onto
            // the stored order; the user and cart data are left as they are.
            order.DeliveryAddress = orderForEditing.OrderDetails.DeliveryAddress;
            order.DeliveryCity = orderForEditing.OrderDetails.DeliveryCity;
            order.DeliveryCountry = orderForEditing.OrderDetails.DeliveryCountry;
            order.DeliveryPostCode = orderForEditing.OrderDetails.DeliveryPostCode;
            order.DeliveryMethod = orderForEditing.OrderDetails.DeliveryMethod;
            
            //// Payment Details
            paymentDetails.PaymentProcessor = orderForEditing.PaymentDetails.PaymentProcessor;
            // Marking an order as paid here sets the payment to Paid and logs an admin payment
            // entry. Clearing the flag resets the payment to Open, whatever state it was in
            // before.
            if(model.Report[0].HasPayment)
            {
                paymentDetails.Status = (byte)PaymentStatus.Paid;
                ErrorReport.LogMessage("Admin payment (Order ID: " + orderForEditing.OrderDetails.ID + ")!");
            }
            else
            {
                paymentDetails.Status = (byte) PaymentStatus.Open;
            }

            // The payment is saved first; because && short-circuits, a false result from it skips
            // the order save and the method returns false.
            return this.storePaymentDetailsRepo.Save() && this.storeOrdersRepo.Save();
        }

        /// <summary>
        /// Changes the quick order status.
        /// </summary>
        /// <param name="orderId">The order id.</param>
        /// <param name="status">The status.</param>
        public void ChangeQuickOrderStatus(int orderId, byte status)
        {
            // Unlike ChangeOrderStatus, the status arrives as a raw byte and is stored without
            // being checked against OrderStatus.
            QuickOrder quickOrder = this.storeQuickOrderRepo.FindBy(x => x.ID == orderId).First();
            quickOrder.Status = status;
            this.storeQuickOrderRepo.Save();
        }

        /// <summary>
        /// Deletes the order.
        /// </summary>
        /// <param name="orderID">The order ID.</param>
        /// <returns><c>true</c> if the update was successful, otherwise <c>false</c>.</returns>
        public bool DeleteOrder(int orderID)
        {
            StoreOrder order = this.storeOrdersRepo.FindBy(x => x.ID == orderID).First();
            // Deletion only sets IsDeleted; the row stays and is filtered out by the report
            // queries.
            order.IsDeleted = true;
            return this.storeOrdersRepo.Save();
        }

        /// <summary>
        /// Saves the quick order.
        /// </summary>
        /// <param name="model">The model.</param>
        /// <param name="cart">The cart.</param>
        /// <returns>OperationStatus.</returns>
        public OperationStatus SaveQuickOrder(QuickOrderViewModel model, ShoppingCart cart)
        {
            OperationStatus status = new OperationStatus() { Status = true };

            // verifies if cart contents are valid
            OperationStatus validationStatus = cart.ValidateShoppingCart();

            if (!validationStatus.Status)
            {
                return validationStatus;
            }

            // saves the new order to the databases
            model.Entity.OrderRealTime = DateTime.Now;
            // The entity from the view model is saved as given, with only its time, status and
            // deleted flag set here.
            model.Entity.Status = (byte)OrderStatus.NotProcessed;
            model.Entity.IsDeleted = false;
            storeQuickOrderRepo.Add(model.Entity);

            // A failed save is recorded in status and returned; the email and the warehouse save
            // below do not run.
            try
            {
                storeQuickOrderRepo.Save();
            }
            catch (Exception ex)
            {
                status.Status = false;
                status.Message = ex.Message;
                ErrorReport.LogError(ex);
                return status;
            }

            // Send notification email to store.
            {
                // The notification is sent before the warehouse save, so it goes out even if that
                // save later fails and the quick order is removed; its result is not checked.
                CustomMailer mailer = new CustomMailer();
                // The template gets the encoded buyer name and phone and the name of the ordered
                // product; First throws if ProductID matches no store item.
                var strBody = string.Format(
                    Models.Configuration.EmailTemplatesManager.GetTemplateData("QuickOrder.Notification.html"),
                    HttpUtility.HtmlEncode(model.Entity.BuyerName),
                    HttpUtility.HtmlEncode(model.Entity.BuyerPhone),
                    storeItemsRepo.FindBy(x => x.ID == model.Entity.ProductID).First().Name);

                // null is passed where the standard order passes the customer's email.
                var config = mailer.Init(
                    StoreConfiguration.Configuration,
                    Dictionary.strQuickOrder,
                    strBody,
                    null,
                    true);

                mailer.SendMail(
                    config,
                    VelvaZo.Mailer.MailTextFormat.Html);
            }

            // The quick order goes to the warehouse under the store's default partner, and its
            // document note ends with the quick order's ID as read after the save above.
            status.Status = this.SaveWarehouseProOrder(
                            StoreConfiguration.Configuration.DefaultPartnerID,
                            cart,
                            Dictionary.strQuickOrder + " " + model.Entity.ID,
                            WarehouseProConfiguration.ExchangeRate);

            if (!status.Status)
            {
                status.Message = Dictionary.strAlertSaveWarehouseProOrderError;
                // On warehouse failure the quick order just stored is deleted and the deletion
                // saved, while the email already sent stays sent.
                this.storeQuickOrderRepo.Delete(model.Entity);
                this.storeQuickOrderRepo.Save();
                return status;
            }

            return status;
        }

        /// <summary>
        /// Deletes the quick order.
        /// </summary>
        /// <param name="id">The id of the order.</param>
        /// <returns><c>true</c> if the order was deleted, otherwise <c>false</c>.</returns>
        public bool DeleteQuickOrder(int id)
        {
            // Soft delete as for standard orders; First throws for an unknown ID.
            QuickOrder order = this.storeQuickOrderRepo.FindBy(x => x.ID == id).First();
            order.IsDeleted = true;
            return this.storeQuickOrderRepo.Save();
        }

        /// <summary>
        /// Gets the report item view model.
        /// </summary>
        /// <param name="orderID">The order id.</param>
        /// <returns>ReportViewModel.</returns>
        public ReportViewModel GetReportItemViewModel(int orderID)
        {
            // All payments and profiles are loaded into memory and joined to the one order; these
            // are inner joins, so the order needs a payment row and a matching profile to produce
            // a result.
            var report = (from x in storeOrdersRepo.FindBy(x => x.ID == orderID).ToList()
                          join y in this.storePaymentDetailsRepo.GetAll().ToList()
                                on x.ID equals y.OrderID
                          join z in this.userProfilesRepo.GetAll().ToList()
                                on x.UserID equals z.UserId
                          select new { x, y, z }).FirstOrDefault();

            ReportItemViewModel reportItem = new ReportItemViewModel();

            // HasPayment is true only when the payment status is Paid.
            reportItem.HasPayment = report.y.Status == (byte)Models.Payments.PaymentStatus.Paid;
            reportItem.OrderDetails = report.x;
            reportItem.PaymentDetails = report.y;
            reportItem.UserDetails = report.z;

            // Report is filled with a collection initializer, which adds to the list the
            // ReportViewModel already holds instead of replacing it; the combos mark the order's
            // current status and payment processor as selected.
            return new ReportViewModel()
            {
                Report = { reportItem },
                OrderStatuses = this.InitializeOrderStatusesCombo(report.x.Status),
                PaymentTypes = this.InitializePaymentTypesCombo(report.y.PaymentProcessor),
                DeliveryMethods = DeliveryMethod.DeliveryPoint.ToSelectList(-1)
            };
        }

        /// <summary>
        /// Gets the report orders.
        /// </summary>
        /// <param name="take">The take.</param>
        /// <param name="skip">The skip.</param>
        /// <returns>List&lt;Order&gt;.</returns>
        public ReportViewModel GetStandardOrdersReport(int take = -1, int skip = -1)
        {
            ReportViewModel model = new ReportViewModel();

            List<StoreOrder> orders;
            // Paging applies only when both skip and take are zero or more; the defaults of -1
            // return every undeleted order in repository order.
            if (skip > -1 && take > -1)
            {
                orders =
                    this.storeOrdersRepo.FindBy(x => x.IsDeleted != true)
                        .OrderByDescending(x => x.OrderNumber)
                        .Skip(skip)
                        .Take(take)
                        .ToList();

                // Page count is the undeleted order count divided by take in integer math plus
                // one, e.g. 25 orders and take 10 give 3 pages.
                model.NumPages = storeOrdersRepo.FindBy(x => x.IsDeleted != true).Count() / take + 1;
                model.CurrentPage = skip / model.ReportItemsPerPage;
            }
            else
            {
                orders = storeOrdersRepo.FindBy(x => x.IsDeleted != true).ToList();
            }

            // Orders are joined in memory with all payments and profiles, and the inner joins drop
            // any order lacking either, so a page can hold fewer than take items.
            var report = (from x in orders
                          join y in this.storePaymentDetailsRepo.GetAll().ToList()
                              on x.ID equals y.OrderID
                          join z in this.userProfilesRepo.GetAll().ToList()
                              on x.UserID equals z.UserId
                          select new ReportItemViewModel() { OrderDetails = x, PaymentDetails = y, UserDetails = z });

            // ReportItemsPerPage is set to take after the page figures are worked out, and is -1
            // when no paging was asked for.
            model.ReportItemsPerPage = take;
            model.Report = report.ToList();

            return model;
        }

        /// <summary>
        /// Gets the report orders.
        /// </summary>        
        /// <returns>List&lt;Order&gt;.</returns>
        public List<ReportItemViewModel> GetUserOrdersReport(int userID)
        {
            // Loads all undeleted orders and all payments, joins them, then keeps the given user's
            // orders, highest order number first; no profile is joined, so UserDetails is not
            // filled.
            var report = from x in this.storeOrdersRepo.FindBy(x => x.IsDeleted != true).ToList()
                         join y in this.storePaymentDetailsRepo.GetAll().ToList() 
                            on x.ID equals y.OrderID
                         where x.UserID == userID
                         orderby x.OrderNumber descending
                         select new ReportItemViewModel() { OrderDetails = x, PaymentDetails = y };

            return report.ToList();
        }

        /// <summary>
        /// Gets the report.
        /// </summary>
        /// <param name="take">The take.</param>
        /// <param name="skip">The skip.</param>
        /// <returns>List&lt;QuickOrder&gt;.</returns>
        public QuickOrdersListViewModel GetQuickOrdersReport(int take = -1, int skip = -1)
        {
            QuickOrdersListViewModel model = new QuickOrdersListViewModel();
            List<QuickOrder> orders;
            // Same paging rule and page count as the standard report, but ordered by ID, newest
            // first, in both branches.
            if (skip > -1 && take > -1)
            {
                orders = this.storeQuickOrderRepo.FindBy(x => x.IsDeleted != true, "Product")
                        .OrderByDescending(x => x.ID)
                        .Skip(skip)
                        .Take(take)
                        .ToList();
                model.NumPages = storeQuickOrderRepo.FindBy(x => x.IsDeleted != true).Count() / take + 1;
                model.CurrentPage = skip / model.ReportItemsPerPage;
            }
            else
            {
                orders = this.storeQuickOrderRepo.FindBy(x => x.IsDeleted != true, "Product")
                        .OrderByDescending(x => x.ID).ToList();
            }

            // Each quick order gets its own status list with its current status selected.
            foreach (QuickOrder item in orders)
            {
                model.Report.Add(
                    new QuickOrderViewModel()
                    {
                        Entity = item,
                        OrderStatuses = this.InitializeOrderStatusesCombo(item.Status)
                    });
            }

            // -1 when no paging was asked for.
            model.ReportItemsPerPage = take;
            return model;
        }

        /// <summary>
        /// Gets the current user orders report.
        /// </summary>
        /// <returns>List&lt;QuickOrder&gt;.</returns>
        public List<StoreOrder> GetCurrentUserOrdersReport()
        {
            // Only the signed-in user's undeleted orders are read, highest ID first.
            var orders = this.storeOrdersRepo.FindBy(x => x.IsDeleted != true && x.UserID == WebSecurity.CurrentUserId)
                        .OrderByDescending(x => x.ID).ToList();

            foreach (var item in orders)
            {
                // Before returning, the user link is cleared and the user ID, order number and row
                // ID are set to -1, with IsDeleted set false, so callers get only the order's
                // remaining content.
                item.UserProfile = null;
                item.UserID = -1;
                item.OrderNumber = -1;
                item.IsDeleted = false;
                item.ID = -1;
            }

            // ToList builds a new list over the same order objects.
            return orders.ToList();
        }
    }
}
