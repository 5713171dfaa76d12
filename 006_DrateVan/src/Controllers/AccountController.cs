using System.Web.Mvc;
using DrateVan.Infrastructure.Services;
using DrateVan.Models;

namespace DrateVan.Controllers
{
    /// <summary>
    /// Sign-in (where the licence filter and Application_Error send the visitor), sign-out and a
    /// customer's registration.
    /// </summary>
    public class AccountController : LocalizationController
    {
        private IAccountsService accountsService;

        public AccountController(IAccountsService _accountsService)
        {
            accountsService = _accountsService;
        }

        public ActionResult Login(string returnUrl)
        {
            ViewBag.ReturnUrl = returnUrl;
            return View(new LoginModel());
        }

        /// <summary>
        /// Customers and administrators sign in alike; a warehouse operator who has no store
        /// account yet gets an administrator's one on the first sign-in (LoginAdmin).
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Login(LoginModel model, string returnUrl)
        {
            if (ModelState.IsValid)
            {
                var status = accountsService.LoginAdmin(model);
                if (status.Status)
                {
                    return Url.IsLocalUrl(returnUrl) ? (ActionResult)Redirect(returnUrl) : Redirect("~/");
                }
                ModelState.AddModelError("", status.Message ?? "");
            }
            ViewBag.ReturnUrl = returnUrl;
            return View(model);
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult LogOff()
        {
            accountsService.LogOut();
            return Redirect("~/");
        }

        public ActionResult Register()
        {
            return View(new UserProfile());
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Register(UserProfile model)
        {
            if (ModelState.IsValid)
            {
                var status = accountsService.RegisterPublic(model);
                if (status.Status)
                {
                    TempData["message"] = status.Message;
                    return Redirect("~/");
                }
                ModelState.AddModelError("", status.Message ?? "");
            }
            return View(model);
        }
    }
}
