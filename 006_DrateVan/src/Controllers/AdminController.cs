/*
 * Serves the administrator back office of the store: product galleries and descriptions, group
 * SEO, licences, store, payment and courier settings, delivery points, chat history, and the
 * stored layout configurations. Each action hands its work to one of the services received in the
 * constructor and then either renders a view or partial view, redirects, or returns a serialized
 * status string for script callers. Form posts that change data mostly finish with a redirect back
 * to their GET action, carrying a one-time message in TempData. Gallery actions rebuild the whole
 * gallery model after every change, so the page always shows the state that follows the change.
 */
namespace DrateVan.Controllers
{
    using static Telbebex.Common.CommonModule;
    using DrateVan.Infrastructure;
    using DrateVan.Infrastructure.Factories;
    using DrateVan.Infrastructure.Services;
    using DrateVan.Infrastructure.Services.Payments;
    using DrateVan.Infrastructure.Services.Shipping;
    using DrateVan.Models;
    using DrateVan.Models.Common;
    using DrateVan.Models.Configuration;
    using DrateVan.Models.Orders;
    using DrateVan.Models.Payments;
    using DrateVan.Models.ViewModels;
    using DrateVan.Models.WarehousePro;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text.RegularExpressions;
    using System.Web;
    using System.Web.Mvc;
    using System.Web.Script.Serialization;
    using DrateVan.Models.DBContext;
    using DrateVan.Filters;

    /// <summary>
    /// The role check applies to every action in the controller; GetActiveConfiguration is the only
    /// action that opts out with AllowAnonymous.
    /// </summary>
    [Authorize(Roles = "Administrator")]
    public class AdminController : LocalizationController
    {
        /// <summary>
        /// Shared serializer for a few of the JSON-returning actions; several other actions create
        /// their own local instance instead.
        /// </summary>
        JavaScriptSerializer javascriptSerializer = new JavaScriptSerializer();
        private IOrdersService ordersService { get; set; }
        private IReportsService reportsService { get; set; }
        private IMediaService mediaService { get; set; }
        private IStoreService storeService { get; set; }
        private INomenclaturesService nomenclaturesService { get; set; }
        private IPaymentsService paymentsService { get; set; }
        private IShippingService shippingService { get; set; }
        private IDeliveryPointsService deliveryPointsService { get; set; }
        private IStoreLayoutConfigurationService slConfService { get; set; }
        private IChatService chatService { get; set; }
        private ISeoService seoService { get; set; }

        /// <summary>
        /// Every service except the delivery points one is injected; that one is taken from
        /// ShippingServiceFactory and cast, so the factory must return a type implementing
        /// IDeliveryPointsService for DeliveryPoint, or construction fails with
        /// InvalidCastException.
        /// </summary>
        public AdminController(IOrdersService _ordersService,
                               IReportsService _reportsService,
                               IMediaService _mediaService,
                               IStoreService _storeService,
                               INomenclaturesService _nomenclaturesService,
                               IPaymentsService _paymentsService,
                               IStoreLayoutConfigurationService _slConfService,
                               IChatService _chatService,
                               ISeoService _seoService)
            : base()
        {
            reportsService = _reportsService;
            ordersService = _ordersService;
            mediaService = _mediaService;
            storeService = _storeService;
            nomenclaturesService = _nomenclaturesService;
            paymentsService = _paymentsService;
            slConfService = _slConfService;
            chatService = _chatService;
            seoService = _seoService;
            deliveryPointsService = (IDeliveryPointsService)ShippingServiceFactory.GetInstance(DeliveryMethod.DeliveryPoint);
        }

        #region Gallery
        /// <summary>
        /// Builds the model shared by every gallery view: the selected item and group, all item
        /// groups for the group picker, and the items of the chosen group. Each item has its
        /// gallery initialized one at a time, so the cost grows with the size of the group.
        /// </summary>
        private WarehouseProItemGallery InitGalleryDataHelper(int itemID, int groupID)
        {
            WarehouseProItemGallery gallery = new WarehouseProItemGallery();
            gallery.SelectedItemID = itemID;
            gallery.SelectedGroupID = groupID;
            gallery.WarehouseProItemsGroups = this.nomenclaturesService.ItemGroupsList;
            List<StoreItem> items = this.storeService.GetAllItemsInGroup(itemsGroupId: groupID).ToList();
            foreach (var item in items)
            {
                mediaService.InitializeItemGallery(item);
            }

            gallery.Items = items;
            return gallery;
        }

        /// <summary>
        /// Resolves the description record in up to three steps: the stored reference for the id,
        /// then a newly created reference if the item exists, then the first stored reference as a
        /// fallback. For example, itemId 7 with no reference but an existing item gets a new
        /// reference for 7. NotFound is returned only when all three steps give null.
        /// </summary>
        public ActionResult ProductDescription(int itemId = 1)
        {
            var storeItemRef = storeService.GetStoreItemReference(itemId);
            if (storeItemRef == null)
            {
                //Check if item exists in current database. If not - get first item referenced.
                storeItemRef = storeService.ItemExists(itemId) ? storeService.AddStoreItemReference(itemId) : storeService.GetFirstStoreItemReference();
            }
            if (storeItemRef == null)
            {
                return HttpNotFound();
            }

            ViewData["Culture"] = GetCultureName();
            return View(storeItemRef);
        }

        /// <summary>
        /// Request validation is turned off so the posted description can carry HTML markup; the
        /// action returns nothing to the caller.
        /// </summary>
        [ValidateInput(false)]
        public void UpdateProductDescription([System.Web.Http.FromBody]ItemForCourierParams CourierParams, StoreItemReference itemRef)
        {
            storeService.UpdateStoreItemReference(itemRef, CourierParams);
        }

        /// <summary>The SEO of a product group, kept on the group's menu item.</summary>
        public ActionResult GroupSeo(int groupID = -1)
        {
            ViewData["ItemsGroups"] = nomenclaturesService.ItemGroupsList.Select(x => new SelectListItem()
            {
                Text = x.Name,
                Value = x.ID.ToString(),
                Selected = x.ID == groupID
            })
                .ToList();
            // When the group has no SEO record yet, the view gets a new menu item holding only the
            // group id, so the form can post that id back on save.
            return View(seoService.GetSeoByItemsGroupID(groupID) ?? new Models.Menu.StoreMenuItem { WHPGroupID = groupID });
        }

        [HttpPost]
        public ActionResult GroupSeo(Models.Menu.StoreMenuItem model)
        {
            // The message goes into TempData because it has to survive the redirect that follows.
            TempData["message"] = seoService.SaveItemsGroupsSEO(model) ? Resources.Dictionary.strAlertEditSuccessful : Resources.Dictionary.strAlertEditError;
            return RedirectToAction("GroupSeo", new { groupID = model.WHPGroupID });
        }

        public ActionResult Galleries(int groupID = -1)
        {
            // Uses -1 as the item id together with the requested group.
            return View(InitGalleryDataHelper(itemID: -1, groupID: groupID));
        }

        public ActionResult SelectGallery(int itemID, int groupID)
        {
            return View("Galleries", InitGalleryDataHelper(itemID, groupID));
        }

        /// <summary>
        /// Each item's images live in their own folder keyed by its id; for example, itemID 42 maps
        /// to ~/Content/Gallery/42/. The status message goes into ViewData because the view is
        /// rendered directly, with no redirect.
        /// </summary>
        public ActionResult AddImage(int itemID, int groupID, HttpPostedFileBase imageFile)
        {
            var status = mediaService.AddImage(imageFile, Server.MapPath("~/Content/Gallery/" + itemID.ToString() + "/"));
            ViewData["Message"] = status.Message;
            return View("Galleries", InitGalleryDataHelper(itemID, groupID));
        }

        public ActionResult DeleteImage(int itemID, int groupID, string imageFileName)
        {
            // The result of the delete is not shown; the gallery is simply rebuilt and rendered
            // again.
            mediaService.DeleteImage(imageFileName, Server.MapPath("~/Content/Gallery/" + itemID.ToString() + "/"));
            return View("Galleries", InitGalleryDataHelper(itemID, groupID));
        }

        [HttpPost]
        public ActionResult SetMainImage(string imgFileName, int itemID, int groupID)
        {
            mediaService.SetMainImage(imgFileName, Server.MapPath("~/Content/Gallery/" + itemID.ToString() + "/"));
            return View("Galleries", InitGalleryDataHelper(itemID, groupID));
        }

        /// <summary>
        /// Load pertial control for the gallery.
        /// </summary>
        public ActionResult CommonGalleryPanel()
        {
            var files = mediaService.GetCommonGalleryFolderStructure();
            return PartialView("GalleryPanel", files);
        }

        /// <summary>
        /// Load pertial control for the gallery.
        /// </summary>
        public ActionResult CommonGalleryPanelAdminLayout()
        {
            var data = mediaService.GetCommonGalleryPanel();
            return PartialView("GalleryPanelLayout", data);
        }

        /// <summary>
        /// Validate file, Save file to server.
        /// Set message that inform user about his request.
        /// </summary>
        [HttpPost]
        public ActionResult AddCommonImage(HttpPostedFileBase imageFile)
        {
            // Common images go to the StaticContent folder. After the add, the folder tree is
            // re-read so the returned partial lists the new file.
            var status = mediaService.AddImage(imageFile, Server.MapPath("~/Content/Gallery/StaticContent/"));
            TempData["message"] = status.Message;
            return PartialView("GalleryPanel", mediaService.GetCommonGalleryFolderStructure());
        }

        /// <summary>
        /// Delete specific image from server.
        /// </summary>
        /// <param name="imageName">Name of image which will be removed.</param>
        [HttpPost]
        public string DeleteCommonGalleryImage(string imageName)
        {
            // Returns the service status serialized as JSON for the calling script, not as a view.
            var status = mediaService.DeleteCommonGalleryImage(imageName);
            var javascriptSerializer = new JavaScriptSerializer();
            return javascriptSerializer.Serialize(status);
        }

        [HttpPost]
        public string CreateGalleryFolder(string dirName)
        {
            var status = mediaService.CreateFolder(dirName);
            var javascriptSerializer = new JavaScriptSerializer();
            return javascriptSerializer.Serialize(status);
        }

        [HttpPost]
        public string DeleteGalleryFolder(string dirName)
        {
            var status = mediaService.DeleteFolder(dirName);
            var javascriptSerializer = new JavaScriptSerializer();
            return javascriptSerializer.Serialize(status);
        }

        [HttpPost]
        public string AddGalleryImage(HttpPostedFileBase imageFile, string path)
        {
            var targetDir = Server.MapPath("~/Content/Gallery" + path);
            // Rejects with HTTP 400 any target that resolves outside the gallery root, before any
            // file is written.
            if (!IsInsideGallery(targetDir))
            {
                throw new HttpException(400, "Invalid path.");
            }
            // Turns off renaming and allows replacing, so an upload with an existing name
            // overwrites the older file.
            var status = mediaService.AddImage(imageFile, targetDir, replaceOldFiles: true, rename: false);    //add file to the current directory and do not use unique name as the names of all files should be the same.
            var javascriptSerializer = new JavaScriptSerializer();
            return javascriptSerializer.Serialize(status);
        }

        /// <summary>
        /// Compares full paths without trailing separators, ignoring case. A folder counts as
        /// inside when it is the root itself or starts with the root followed by a separator. For
        /// example, ...\Content\Gallery\Banners passes, while the sibling ...\Content\GalleryOld
        /// fails, because appending the separator stops a bare prefix from matching.
        /// </summary>
        private bool IsInsideGallery(string directory)
        {
            var galleryRoot = Path.GetFullPath(Server.MapPath("~/Content/Gallery")).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            var fullDir = Path.GetFullPath(directory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            return fullDir.Equals(galleryRoot, StringComparison.OrdinalIgnoreCase)
                || fullDir.StartsWith(galleryRoot + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Works like DeleteGalleryImage but renders the refreshed panel and puts the message in
        /// TempData instead of returning it.
        /// </summary>
        public ActionResult DeleteCommonImage(string imageName)
        {
            var status = mediaService.DeleteImage(imageName, Server.MapPath("~/Content/Gallery/StaticContent/"));
            TempData["message"] = status.Message;
            return PartialView("GalleryPanel", mediaService.GetCommonGalleryFolderStructure());
        }

        [HttpPost]
        public string DeleteGalleryImage(string imageName)
        {
            // The file name is trimmed before use, and the reply is the plain message text rather
            // than JSON.
            var status = mediaService.DeleteImage(imageName.Trim(), Server.MapPath("~/Content/Gallery/StaticContent/"));
            return status.Message;
        }
        #endregion

        #region Licenses

        public ActionResult License(LicenseViewModel model)
        {
            return View(model);
        }

        [HttpPost]
        public ActionResult AddLicense(string licenseCode)
        {
            // Passes the code and the config folder to Filters.Lpk.Svl and picks one of two
            // messages from the boolean result. A fresh, empty model is shown afterwards.
            var result = Filters.Lpk.Svl(licenseCode, Server.MapPath("~/Config/"));
            if (result)
            {
                ViewBag.Message = Resources.Dictionary.strAlertLicenceSuccessful;
            }
            else
            {
                ViewBag.Message = Resources.Dictionary.strAlertLicenceFailed;
            }
            return View("License", new LicenseViewModel());
        }

        [HttpPost]
        public ActionResult DeleteLicenses(LicenseViewModel model)
        {
            // Gathers the value of every submitted form field, whatever its key, so that the
            // checked domain boxes can be matched by value.
            var selected = Request.Form.AllKeys
                .Select(key => Request.Form[key])
                .ToList();

            // Keeps only the model's domains whose value was also submitted. For example, domains
            // ["a.com", "b.com"] with "b.com" among the form values leaves ["b.com"].
            var intersect = model.Domains
                .Where(selected.Contains)
                .ToList();

            Filters.Lpk.Dvl(intersect.ToArray(), Server.MapPath("~/Config/"));
            return View("License", new LicenseViewModel());
        }

        [HttpPost]
        public ActionResult GetSerialNumber(string domainName)
        {
            //prepare domain name, and get its serial number
            domainName = domainName.Trim();
            var regex = new Regex("^(http://www.)|(www.)");
            var forSP = regex.Replace(domainName, "");
            var serialNumber = Filters.Lpk.ConvertSp(forSP);
            return View("License", new LicenseViewModel { SerialNumber = serialNumber });
        }
        #endregion

        #region Settings
        /// <summary>
        /// Fills one select list per nomenclature for the settings form; each option uses the
        /// record id as its value and a display field as its text.
        /// </summary>
        public ActionResult Settings()
        {
            //Init selectlists
            ViewData["PartnersList"] = nomenclaturesService.PartnersList.Select(x => new SelectListItem()
            {
                Text = x.Company,
                Value = x.ID.ToString()
            })
                .ToList();

            ViewData["ObjectsList"] = nomenclaturesService.ObjectsList.Select(x => new SelectListItem()
            {
                Text = x.Name,
                Value = x.ID.ToString()
            })
                .ToList();

            ViewData["UsersList"] = nomenclaturesService.UsersList.Select(x => new SelectListItem()
            {
                Text = x.Name,
                Value = x.ID.ToString()
            })
                .ToList();

            ViewData["CurrenciesList"] = nomenclaturesService.CurrenciesList.Select(x => new SelectListItem()
            {
                Text = x.Currency,
                Value = x.ID.ToString()
            })
                .ToList();

            ViewData["ItemGroupsList"] = nomenclaturesService.ItemGroupsList.Select(x => new SelectListItem()
            {
                Text = x.Name,
                Value = x.ID.ToString()
            })
                .ToList();

            // Each configured source object id is looked up in the objects list to get its name.
            // If any id has no match, Find returns null and reading Name throws. The empty catch
            // then leaves this ViewData entry unset instead of failing the page.
            try
            {
                ViewData["GoodsSourceObjects"] = StoreConfiguration.Configuration.GoodsSourceObjects.Select(x => new SelectListItem()
                {
                    Text = nomenclaturesService.ObjectsList.Find(y => y.ID == x).Name,
                    Value = x.ToString()
                })
                    .ToList();
            }
            catch { 
                //do nothing
            }

            var priceList = new List<SelectListItem>();
            foreach (var priceItem in Enum.GetValues(typeof(GoodPriceGroup)))
            {
                var priceName = priceItem.ToString();
                // The NotSet and LastPrice members are skipped, matched case-insensitively by
                // name. Every other price group is listed with its text looked up as a resource
                // key equal to the enum name.
                if (priceName.ToLower() == "notset" || priceName.ToLower() == "lastprice")
                    continue;

                priceList.Add(new SelectListItem
                        {
                            Text = Resources.Dictionary.ResourceManager.GetString(priceName),
                            Value = (priceItem).ToString()
                        });
            }
            ViewData["PriceGroupList"] = priceList;

            return View(StoreConfiguration.Configuration);
        }

        [HttpPost]
        [ValidateInput(false)]
        public ActionResult Settings(StoreConfiguration conf, string[] GoodsSourceObjects)
        {
            // A missing GoodsSourceObjects array counts as invalid input, so at least one source
            // object must be selected.
            if (!ModelState.IsValid || GoodsSourceObjects == null)
            {
                TempData["message"] = Resources.Dictionary.strAlertPleaseProvideCorrectData;
                return RedirectToAction("Settings");
            }

            // The posted id strings replace whatever list the binder produced; each string is
            // parsed to int.
            conf.GoodsSourceObjects = new List<int>();

            foreach (var goodsObject in GoodsSourceObjects)
            {
                conf.GoodsSourceObjects.Add(int.Parse(goodsObject));
            }


            var status = storeService.SaveSettings(conf);
            TempData["message"] = status.Message;

            //reload exchange rate       
            WarehouseProConfiguration.ExchangeRate = nomenclaturesService.CurrenciesList.FirstOrDefault(x => x.ID == StoreConfiguration.Configuration.DefaultCurrencyID).ExchangeRate;

            return RedirectToAction("Settings");
        }

        public ActionResult PaymentSettings()
        {
            return View(paymentsService.PaymentConfiguration);
        }

        [HttpPost]
        public ActionResult PaymentSettings(StorePaymentsConfiguration conf)
        {
            // On invalid input the view is rendered directly and with no model, while a successful
            // save redirects back to the GET action.
            if (!ModelState.IsValid)
            {
                TempData["message"] = Resources.Dictionary.strAlertPleaseProvideCorrectData;
                return View();
            }

            // Only the processors that are switched on have to pass their own IsValid check; a
            // processor that is turned off is never checked.
            if ((conf.ActivateEpay && !conf.IsValid(PaymentProcessor_.Epay)) || (conf.ActivatePaypal && !conf.IsValid(PaymentProcessor_.Paypal)))
            {
                TempData["message"] = Resources.Dictionary.strAlertPleaseProvideCorrectData;
                return View();
            }

            bool status = paymentsService.SavePaymentSettings(conf);

            if (status)
            {
                TempData["message"] = Resources.Dictionary.strAlertSettingsStoredSuccessfully;
            }
            else
            {
                TempData["message"] = Resources.Dictionary.strAlertSettingsError;
                return View();
            }

            return RedirectToAction("PaymentSettings");
        }

        /// <summary>
        /// Test SMTP server.
        /// </summary>
        /// <param name="tbSmtpHost">SMTP host.</param>
        /// <param name="tbSmtpPort">SMTP port</param>
        /// <param name="tbSmtpUser">SMTP user</param>
        /// <param name="tbSmtpPassword">SMTP password.</param>
        /// <param name="tbSmtpSubject">SMTP subject.</param>
        /// <param name="tbSmtpAdminEmailsList">SMTP Admin emails list</param>
        /// <param name="tbSmtpSender">SMTP sender</param>
        /// <returns>if success - "send mail message". if error - "error message"</returns>
        [HttpPost]
        public string SmtpTest(string tbSmtpHost, string tbSmtpPort, string tbSmtpUser,
                                string tbSmtpPassword, string tbSmtpSubject, string tbSmtpAdminEmailsList, string tbSmtpSender)
        {
            // The same resource text serves as the mail title, the mail body and the success
            // reply.
            string message = Resources.Dictionary.strAlertSMTPTestMessage;
            CustomMailer mailer = new CustomMailer();

            // Builds a configuration that is never saved, just to feed the mailer. Convert.ToInt32
            // returns 0 for a null port and throws FormatException for text that is not a number.
            var conf = new StoreConfiguration()
            {
                SmtpHost = tbSmtpHost,
                SmtpUser = tbSmtpUser,
                SmtpPassword = tbSmtpPassword,
                SmtpSubject = tbSmtpSubject,
                SmtpPort = Convert.ToInt32(tbSmtpPort),
                SmtpAdminEmailsList = tbSmtpAdminEmailsList,
                SmtpSender = tbSmtpSender
            };

            var mailConf = mailer.Init(conf, title: message, message: message, attachment: null, systemSend: true);
            if (mailer.SendMail(mailConf, VelvaZo.Mailer.MailTextFormat.Text))
            {
                return Resources.Dictionary.strAlertSMTPTestMessage;
            }
            else
            {
                // On failure the mailer's exception is logged, and its message is appended to the
                // error text sent back to the caller.
                ErrorReport.LogError(mailer.ExceptionInfo);
                return (Resources.Dictionary.strAlertSMTPTestError + mailer.ExceptionInfo.Message);
            }
        }
        #endregion

        #region Nomenclatures & materials
        public ActionResult QRCodes(int? groupID)
        {
            ViewData["ItemsGroups"] = nomenclaturesService.ItemGroupsList.Select(x => new SelectListItem()
            {
                Text = x.Name,
                Value = x.ID.ToString()
            })
                .ToList();

            // A missing group id is passed to the service as -1.
            var group = groupID.HasValue ? groupID.Value : -1;
            return View(storeService.GetAllItemsInGroup(itemsGroupId: group));
        }

        public ActionResult Products()
        {
            return View();
        }

        public ActionResult DeliveryPoints()
        {
            return View(deliveryPointsService.GetDeliveryPoints().ToList());
        }

        /// <summary>
        /// Saves a placeholder point, with a 0.50 price and localized label texts as the address
        /// fields, then opens its edit page. The redirect reads point.ID after the add, so it
        /// reaches the new record only if the add stores the new ID on this same object.
        /// </summary>
        public RedirectToRouteResult AddDeliveryPoint()
        {
            DeliveryPoint point = new DeliveryPoint
            {
                DeliveryPrice = 0.50m,
                DeliveryAddress = Resources.Dictionary.strLblDeliveryAddress,
                DeliveryCity = Resources.Dictionary.strCity,
                DeliveryCountry = Resources.Dictionary.strCountry,
                DeliveryPostCode = Resources.Dictionary.strPostCode
            };
            deliveryPointsService.AddDeliveryPoint(point);

            return RedirectToAction("UpdateDeliveryPoint", new { id = point.ID });
        }

        public RedirectToRouteResult DeleteDeliveryPoint(int id)
        {
            deliveryPointsService.DeleteDeliveryPoint(id);
            return RedirectToAction("DeliveryPoints");
        }

        public ActionResult UpdateDeliveryPoint(int id)
        {
            var point = deliveryPointsService.GetDeliveryPoint(id);
            return View(point);
        }

        [HttpPost]
        public ActionResult UpdateDeliveryPoint(DeliveryPoint point)
        {
            // The service update runs only when binding succeeded. Either a binding error or a
            // false result re-renders the form with the posted values and an alert.
            if (ModelState.IsValid && deliveryPointsService.UpdateDeliveryPoint(point.ID, point))
            {
                return RedirectToAction("DeliveryPoints");
            }
            else
            {
                ViewBag.Alert = Resources.Dictionary.strAlertEditError;
                return View(point);
            }
        }

        public ActionResult DeliveryPointProfile()
        {
            // The model is taken from ViewData["model"] instead of a request parameter; when that
            // entry is absent, the cast yields null.
            DeliveryPoint point = (DeliveryPoint)ViewData["model"];
            return View(point);
        }
        #endregion

        #region Store Couriers
        public ActionResult StoreCourierSettings()
        {
            List<SelectListItem> buyerTypes = new List<SelectListItem>();
            // Receiver is preselected; the values "0" and "1" identify sender and receiver in the
            // posted settings.
            buyerTypes.Add(new SelectListItem() { Text = Resources.Dictionary.strSender, Value = "0" });
            buyerTypes.Add(new SelectListItem() { Text = Resources.Dictionary.strReceiver, Value = "1", Selected = true });
            ViewData["BuyerType"] = buyerTypes;
            ViewData["Culture"] = GetCultureName();
            return View(Models.Couriers.CouriersSettings.GetInstance());
        }

        [HttpPost]
        public RedirectToRouteResult UpdateStoreCoureirSettings(Models.Couriers.CouriersSettings settings)
        {
            // Persists the bound settings through the model's own Save method, then redirects back
            // to the settings page.
            settings.Save();
            return RedirectToAction("StoreCourierSettings");
        }
        #endregion

        #region Database settings
        public ActionResult DatabaseSettings()
        {
            // Reads the connection details from the data context, and the build date and version
            // from appSettings; a missing key gives null.
            AppSettingsViewModel data = new AppSettingsViewModel
            {
                DataSource = ECommerceProDataContext.DataSource,
                BuildDate = System.Configuration.ConfigurationManager.AppSettings["BuildDate"],
                DatabaseUser = ECommerceProDataContext.UserID,
                AppVersion = System.Configuration.ConfigurationManager.AppSettings["DBVersion"],
                InitialCatalog = ECommerceProDataContext.InitialCatalog
            };
            return View(data);
        }

        public ActionResult ChatRoom()
        {
            // The chat operator is named after the signed-in administrator.
            return View(new ChatRoomModel
            {
                OperatorName = HttpContext.User.Identity.Name
            });
        }

        public ActionResult ChatHistories(int index = 0)
        {
            ViewData["ConversationsCount"] = chatService.GetConversationsCount();
            //the query should take into account the page state
            ViewData["CurrentPage"] = index;
            // Pages hold 50 conversations each, with a zero-based index; for example, index 2
            // skips 100 conversations and takes the next 50.
            return View(chatService.GetConversations(index * 50, 50));
        }

        [HttpDelete]
        public EmptyResult DeleteConversation(int convId)
        {
            chatService.DeleteConversation(convId);
            return new EmptyResult();
        }
        #endregion

        #region Update database
        public ActionResult ImportOldAppVersionData()
        {
            // Runs the import on a plain GET and reports the result on the Settings page through
            // TempData.
            var status = DatabaseInit.ImportOldAppVersionData();
            if (status.Status == true)
            {
                TempData["message"] = Resources.Dictionary.strAlertImportDataOldAppSuccessful;
            }
            else
            {
                TempData["message"] = status.Message;
            }

            return RedirectToAction("Settings");
        }
        #endregion

        #region Layout manager

        /// <summary>
        /// LpkAttribute is an extra filter on this page, in addition to the class-wide role check.
        /// </summary>
        [LpkAttribute]
        public ActionResult LayoutManager()
        {
            // Combines the stored configurations, the view settings read from the demo theme
            // folder, the active configuration and the backup versions into one page model.
            LayoutManagerModel layoutManager = new LayoutManagerModel
            {
                Configurations = slConfService.StoredConfigurations(),
                Views = ViewsSettingsServices.getViews(Server.MapPath("~/Scripts/Source/Themes/DemoTheme/Views/ViewsSettings/")),
                Configuration = slConfService.GetActiveConfiguration(),
                BackupVersions = slConfService.BackupVersions()
            };
            return View(layoutManager);
        }

        [HttpPost]
        public EmptyResult DeleteConfiguration(string configName)
        {
            slConfService.DeleteConfiguration(configName);
            return new EmptyResult();
        }

        [HttpPost]
        public EmptyResult ChangeConfigVersion(string version)
        {
            // Versions are identified by a timestamp string. DateTime.Parse reads it with the
            // current culture and throws FormatException when the text cannot be parsed.
            slConfService.ChangeVersion(DateTime.Parse(version));
            return new EmptyResult();
        }

        [HttpPost]
        public string AddConfiguration(string configName)
        {
            // A false result is always reported as "already exists"; the reply is JSON carrying a
            // status flag and a message.
            var status = slConfService.AddConfiguration(configName) == true ? new { status = true, message = Resources.Dictionary.strConfigCreateSuccessfull }
                                                                            : new { status = false, message = Resources.Dictionary.strConfigAlreadyExists };
            return new JavaScriptSerializer().Serialize(status);
        }

        /// <summary>
        /// NoStore keeps clients from storing the reply, and VaryByParam "*" makes the server cache
        /// a separate entry per parameter value for at most one second.
        /// </summary>
        [OutputCache(NoStore = true, Duration = 1, VaryByParam = "*")]
        public string GetConfigurationVersions(string name)
        {
            return new JavaScriptSerializer().Serialize(slConfService.GetConfigurationVersions(name));
        }

        public EmptyResult SetActiveConfiguration(string configName)
        {
            slConfService.SetActiveConfiguration(configName);
            return new EmptyResult();
        }

        public string GetAllItemsInGroup(int groupId)
        {
            var storeItems = this.storeService.GetAllItemsInGroup(groupId);
            // Returns the group's items as JSON, using the shared serializer field.
            return javascriptSerializer.Serialize(storeItems);
        }

        public string GetConfigurationNames()
        {
            return new JavaScriptSerializer().Serialize(slConfService.GetConfigurationNames());
        }

        [OutputCache(NoStore = true, Duration = 1, VaryByParam = "*")]
        public string GetConfigurationByVersion(string version)
        {
            return slConfService.GetConfigurationByVersion(version);
        }

        public string GetConfigurationVersion()
        {
            return slConfService.GetActiveConfigurationVersion().ToString();
        }

        public string UploadConfigurationFile(HttpPostedFileBase configFile)
        {
            // Hands the uploaded archive, the layout service and the application root folder to
            // the loader, then returns its status as JSON.
            var status = LayoutConfigurationFile.LoadConfigurationFromZip(configFile, slConfService, Server.MapPath("~/"));
            return this.javascriptSerializer.Serialize(status);
        }

        /// <summary>
        /// Validation is off because the configuration text is posted raw and may contain
        /// markup-like characters.
        /// </summary>
        [ValidateInput(false)]
        [HttpPost]
        public EmptyResult CreateConfigurationFile(string configName, string configuration)
        {
            LayoutConfigurationFile.CreateConfigurationFileZip(configName, configuration, Server.MapPath("~/"));
            return new EmptyResult();
        }

        /// <summary>
        /// Uses the active layout version as an ETag. When the client sends back a matching
        /// If-None-Match value, with an exact string match, the reply is 304 with an empty body;
        /// otherwise the full configuration is returned.
        /// </summary>
        [AllowAnonymous]
        public string GetActiveConfiguration()
        {
            var currentEtag = Request.Headers["If-None-Match"];
            var layoutVersion = slConfService.GetActiveConfigurationVersion().ToString();

            // The cache policy and ETag are set before the check, so both the 304 reply and the
            // full reply carry them.
            Response.Cache.SetCacheability(HttpCacheability.ServerAndPrivate);
            Response.Cache.SetETag(layoutVersion);
            Response.Cache.VaryByHeaders["If-None-Match"] = true;

            if (currentEtag == layoutVersion)
            {
                Response.StatusCode = 304;
                return "";
            }

            return slConfService.GetActiveConfiguration();
        }

        public ActionResult LayoutManagerDictionary()
        {
            return PartialView();
        }

        public string GetConfiguration(string name)
        {
            return slConfService.GetConfiguration(name);
        }

        [HttpPost]
        public string CopyConfiguration(string configName, string copyName)
        {
            // Same reply shape as AddConfiguration; a false result from the copy is reported as
            // "already exists".
            var status = slConfService.CopyConfiguration(configName, copyName) == true ? new { status = true, message = Resources.Dictionary.strConfigCreateSuccessfull }
                                                                                       : new { status = false, message = Resources.Dictionary.strConfigAlreadyExists };
            return new JavaScriptSerializer().Serialize(status);
        }

        [HttpPost]
        [ValidateInput(false)]
        public EmptyResult SaveActiveConfiguration(string configuration)
        {
            // Overwrites the active configuration with the posted text and returns an empty body.
            slConfService.SaveActiveConfiguration(configuration);
            return new EmptyResult();
        }

        [HttpPost]
        [ValidateInput(false)]
        public EmptyResult SaveConfiguration(string name, string configuration)
        {
            // Saves the posted text under the given name and returns an empty body.
            slConfService.SaveConfiguration(name, configuration);
            return new EmptyResult();
        }
        #endregion

        #region Nomenclatures
        public string GetItemGroupsAsMenuItems()
        {
            // The groups are serialized with a serializer not declared in this class; the result
            // is the JSON text.
            return serializer.Serialize(nomenclaturesService.ItemGroupsAsMenuItems);
        }
        #endregion

        public ActionResult RestartApp()
        {
            try
            {
                //restart app
                HttpRuntime.UnloadAppDomain();
                this.TempData["message"] = "Application restart was successful!";
            }
            catch (Exception ex)
            {
                this.TempData["message"] = "Application restart error: " + ex.Message;
            }

            return this.RedirectToAction("Settings");
        }

        private string Get(string key)
        {
            // Returns the raw form value for the key, or null when that field was not posted.
            return Request.Form[key];
        }
    }
}
