/*
 * Account actions that pair a GET form with an anti-forgery-checked POST and pass the work to
 * IAccountsService. The service returns a status with a Status flag and an optional Message. On
 * success the action redirects and usually carries a message in TempData. On failure it adds a
 * model error and shows the form again with the posted model. Administrator registration reuses
 * the Register view but calls RegisterAdmin.
 */
using System.Web.Mvc;
using System.Web.Security;
using DrateVan.Infrastructure.Services;
using DrateVan.Models;
using WebMatrix.WebData;

namespace DrateVan.Controllers
{
    /// <summary>
    /// Sign-in (where the licence filter and Application_Error send the visitor), sign-out, a
    /// customer's registration, profile, password and removal, and an administrator's registration.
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
        /// A customer (role User) signs in through LoginPublic; anyone else through LoginAdmin, where
        /// a warehouse operator who has no store account yet gets an administrator's one.
        /// </summary>
        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult Login(LoginModel model, string returnUrl)
        {
            if (ModelState.IsValid)
            {
                // Only a name that exists and has the role "User" goes to LoginPublic; every other
                // name, including an unknown one, goes to LoginAdmin.
                var status = WebSecurity.UserExists(model.UserName) && Roles.IsUserInRole(model.UserName, "User") ? accountsService.LoginPublic(model) : accountsService.LoginAdmin(model);
                if (status.Status)
                {
                    // Only a local returnUrl is followed; any other value, including null or
                    // empty, redirects to the site root.
                    return Url.IsLocalUrl(returnUrl) ? (ActionResult)Redirect(returnUrl) : Redirect("~/");
                }
                // The service's own message is shown when it gives one; otherwise the generic
                // invalid user name or password text is used.
                ModelState.AddModelError("", status.Message ?? Resources.Dictionary.strAlertAccountInvalidUserNameOrPassword);
            }
            // ReturnUrl is set again so that the form shown again posts it back.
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
                // When the service gives no message, an empty model error is still added, so the
                // form shows as failed without text.
                ModelState.AddModelError("", status.Message ?? "");
            }
            return View(model);
        }

        [Authorize(Roles = "Administrator")]
        public ActionResult RegisterAdmin()
        {
            return View("Register", new UserProfile());
        }

        [HttpPost]
        [Authorize(Roles = "Administrator")]
        [ValidateAntiForgeryToken]
        public ActionResult RegisterAdmin(UserProfile model)
        {
            if (ModelState.IsValid)
            {
                var status = accountsService.RegisterAdmin(model);
                if (status.Status)
                {
                    TempData["message"] = status.Message;
                    // A new administrator is confirmed on the admin area, not on the store front.
                    return Redirect("~/Admin");
                }
                ModelState.AddModelError("", status.Message ?? "");
            }
            return View("Register", model);
        }

        /// <summary>An administrator's password through ChangePasswordAdmin, a customer's through ChangePasswordPublic.</summary>
        [Authorize]
        public ActionResult ChangePassword()
        {
            return View(new ChangePasswordModel());
        }

        [HttpPost]
        [Authorize]
        [ValidateAntiForgeryToken]
        public ActionResult ChangePassword(ChangePasswordModel model)
        {
            if (ModelState.IsValid)
            {
                // The user name comes from the signed-in identity, so any posted UserName is
                // replaced.
                model.UserName = User.Identity.Name;
                var status = User.IsInRole("Administrator") ? accountsService.ChangePasswordAdmin(model) : accountsService.ChangePasswordPublic(model);
                if (status.Status)
                {
                    TempData["message"] = Resources.Dictionary.strAlertEditSuccessful;
                    return Redirect("~/");
                }
                // Every failure shows the old-password mismatch text, whatever the service
                // reported.
                ModelState.AddModelError("", Resources.Dictionary.strOldPasswordDontMatch);
            }
            return View(model);
        }

        /// <summary>A new password is mailed to the customer's address (template ResetForgottenPassword.html).</summary>
        public ActionResult ResetPassword()
        {
            return View();
        }

        [HttpPost]
        [ValidateAntiForgeryToken]
        public ActionResult ResetPassword(string email)
        {
            // A missing email is passed on as "". The service's message is shown whether the reset
            // succeeded or not.
            ViewBag.Message = accountsService.ResetPasswordPublic(email ?? "").Message;
            return View();
        }

        [Authorize]
        public ActionResult EditProfile()
        {
            // The profile is found by the WebSecurity id of the signed-in name.
            return View(accountsService.GetUserProfileByID(WebSecurity.GetUserId(User.Identity.Name)));
        }

        [HttpPost]
        [Authorize]
        [ValidateAntiForgeryToken]
        public ActionResult EditProfile(EditProfileModel model)
        {
            // The service's message is stored for any outcome, and the redirect to the GET action
            // shows it with the reloaded profile.
            TempData["message"] = accountsService.EditProfilePublic(model).Message;
            return RedirectToAction("EditProfile");
        }

        /// <summary>The signed-in customer removes the own account and is signed out.</summary>
        [Authorize]
        public ActionResult RemoveAccount()
        {
            return View();
        }

        [HttpPost]
        [Authorize]
        [ValidateAntiForgeryToken]
        public ActionResult RemoveAccount(string confirm)
        {
            // If removal fails, the user stays signed in and is sent back to EditProfile with an
            // error.
            if (!accountsService.RemoveAccount(WebSecurity.GetUserId(User.Identity.Name)))
            {
                TempData["message"] = Resources.Dictionary.strAlertDeleteError;
                return RedirectToAction("EditProfile");
            }
            // Sign-out happens only after the account was removed.
            accountsService.LogOut();
            TempData["message"] = Resources.Dictionary.strAlertDeleteSuccessful;
            return Redirect("~/");
        }
    }
}
