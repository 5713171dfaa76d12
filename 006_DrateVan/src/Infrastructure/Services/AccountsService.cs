/*
 * Manages site accounts on top of WebMatrix WebSecurity and ASP.NET Roles, with user profiles,
 * partners and warehouse users read and written through injected generic repositories.
 * Registration runs through RegisterHelper, which rejects duplicate user names and emails, creates
 * the membership account with its profile columns and can email the credentials; the public and
 * admin wrappers then add the "User" or "Administrator" role. Both login paths refuse soft-deleted
 * profiles before calling WebSecurity.Login. Authentication state and the current user id fall
 * back to session values when WebSecurity has none, and LogOut clears both.
 */
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models;
using DrateVan.Models.Common;
using DrateVan.Models.Configuration;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using WebMatrix.WebData;
using DrateVan.Models.WarehousePro;
using System.Web.Security;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>
    /// Stateful per instance only through the three repositories; all per-user state lives in
    /// WebSecurity, Roles or the HTTP session.
    /// </summary>
    public class AccountsService : IAccountsService
    {
        private IGenericRepository<UserProfile> userProfilesRepo;
        private IGenericRepository<WarehouseProPartner> warehouseProPartnersRepo;
        private IGenericRepository<WarehouseProUser> warehouseProUsersRepo;
        
        /// <summary>
        /// The profile repository is used for reads and saves, the partner repository for partner
        /// names and price groups, and the warehouse user repository only by LoginAdmin.
        /// </summary>
        public AccountsService(IGenericRepository<UserProfile> _userProfilesRepo, IGenericRepository<WarehouseProPartner> _warehouseProPartnersRepo, IGenericRepository<WarehouseProUser> _warehouseProUsersRepo)
        {
            userProfilesRepo = _userProfilesRepo;
            warehouseProPartnersRepo = _warehouseProPartnersRepo;
            warehouseProUsersRepo = _warehouseProUsersRepo;
        }

        /// <summary>
        /// Shared by RegisterPublic, RegisterAdmin and the on-the-fly admin creation in LoginAdmin;
        /// it assigns no role, so callers add one after a successful result.
        /// </summary>
        private RegisterOperationStatus RegisterHelper(UserProfile model, bool sendNotificationEmail = true)
        {
            string message = string.Empty;

            // A personal number of "0" is stored as null, so "0" never reaches the profile column.
            if (model.PersonalNumber == "0")
            {
                model.PersonalNumber = null;
            }

            // The user name check comes first, so input that repeats both the name and the email
            // gets the duplicate name message.
            if (WebSecurity.UserExists(model.UserName))
            {
                return new RegisterOperationStatus
                {
                    Status = false,
                    Message = Resources.Dictionary.strAlertAccountDuplicateUserName
                };
            }

            // The email match is trimmed and case-insensitive and skips soft-deleted profiles, so
            // an email freed by RemoveAccount can be registered again.
            if (GetUserNameByEmail(model.Email) != null)
            {
                return new RegisterOperationStatus
                {
                    Status = false,
                    Message = Resources.Dictionary.strAlertAccountDuplicateEmail
                };
            }

            try
            {
                // Each anonymous property maps to a profile column. PartnerID always comes from
                // the configured default, not from model.PartnerID, and requireConfirmationToken
                // false makes the account usable at once.
                WebSecurity.CreateUserAndAccount(
                    model.UserName,
                    model.Password,
                    propertyValues: new 
                    {
                        UserType = model.UserType,
                        Company = model.Company,
                        Address = model.Address,
                        Phone = model.Phone,
                        Email = model.Email,
                        VatNumber = model.VatNumber,
                        Bulstat = model.Bulstat,
                        MOL = model.MOL,
                        PersonalNumber = model.PersonalNumber,
                        FirstName = model.FirstName,
                        SecondName = model.SecondName,
                        LastName = model.LastName,
                        PartnerID = StoreConfiguration.Configuration.DefaultPartnerID,
                        Country = model.Country,
                        City = model.City,
                        PostCode = model.PostCode
                    }
                    , 
                    requireConfirmationToken:false
                );
            }
            catch (MembershipCreateUserException ex)
            {
                // Creation failures are logged and turned into a localized message through
                // ErrorCodeToString instead of being rethrown.
                ErrorReport.LogMessage(" ************************* MembershipCreateUserException *********************** ");
                ErrorReport.LogError(ex);
                return new RegisterOperationStatus
                {
                    Message = ErrorCodeToString(ex.StatusCode),
                    Status = false
                };
            }
            
            // notification email
            if (sendNotificationEmail)
            {
                // The template's {0} and {1} placeholders receive the user name and the plain
                // password.
                string _html = EmailTemplatesManager.GetTemplateData("Register.Notification.html");

                string _content = string.Format(_html, model.UserName, model.Password);

                CustomMailer mailer = new CustomMailer();
                VelvaZo.EmailConfiguration mailerConfiguration
                    = mailer.Init(StoreConfiguration.Configuration, Resources.Dictionary.strNewRegistration, _content, model.Email, true);
                // A failed email does not undo the account; only its warning text is kept for the
                // final message.
                if (!mailer.SendMail(mailerConfiguration))
                {
                    message = Resources.Dictionary.strAlertErrorSendingRegEmail;
                    ErrorReport.LogError(mailer.ExceptionInfo);
                }
            }

            // Status is true here even if the email failed; in that case Message is the success
            // text, a space and the email warning.
            return new RegisterOperationStatus
            {
                Message = Resources.Dictionary.strAlertRegistrationSuccessful + " " + message,
                Status = true
            };
        }

        /// <summary>
        /// Builds a unique-looking placeholder email from the current tick count, so repeated calls
        /// seldom collide and GetUserNameByEmail does not report it as a duplicate.
        /// </summary>
        private string GetRandomEmail()
        {
            return DateTime.Now.Ticks.ToString() + "@notexists.com";
        }

        /// <summary>
        /// Maps each membership creation status to its localized alert; any status not listed falls
        /// back to the unknown-error text.
        /// </summary>
        private static String ErrorCodeToString(MembershipCreateStatus createStatus)
        {
            switch (createStatus)
            {
                case MembershipCreateStatus.DuplicateUserName:
                    return Resources.Dictionary.strAlertAccountDuplicateUserName;

                case MembershipCreateStatus.DuplicateEmail:
                    return Resources.Dictionary.strAlertAccountDuplicateEmail;

                case MembershipCreateStatus.InvalidPassword:
                    return Resources.Dictionary.strAlertAccountInvalidPassword;

                case MembershipCreateStatus.InvalidEmail:
                    return Resources.Dictionary.strAlertAccountInvalidEmail;

                case MembershipCreateStatus.InvalidAnswer:
                    return Resources.Dictionary.strAlertAccountInvalidAnswer;

                case MembershipCreateStatus.InvalidQuestion:
                    return Resources.Dictionary.strAlertAccountInvalidQuestion;

                case MembershipCreateStatus.InvalidUserName:
                    return Resources.Dictionary.strAlertAccountInvalidUserName;

                case MembershipCreateStatus.ProviderError:
                    return Resources.Dictionary.strAlertAccountProviderError;

                case MembershipCreateStatus.UserRejected:
                    return Resources.Dictionary.strAlertAccountUserRejected;

                default:
                    return Resources.Dictionary.strAlertAccountUnknownError;
            }
        }

        /// <summary>
        /// WebSecurity wins when it reports an authenticated user; otherwise the session flag
        /// decides. For example, WebSecurity false with the session flag true gives true, and a
        /// missing flag gives false.
        /// </summary>
        public bool IsAuthenticated
        {
            get
            {
                bool value = false;
                if (HttpContext.Current.Session["IsAuthenticated"] != null)
                {
                    value = (bool)HttpContext.Current.Session["IsAuthenticated"];
                }

                return (WebSecurity.IsAuthenticated == true ? true : value);
            }
            set
            {
                // Only the session flag is written; WebSecurity's state is unaffected.
                HttpContext.Current.Session["IsAuthenticated"] = value;
            }
        }

        /// <summary>
        /// Returns WebSecurity's id when it is not -1, else the session value, else -1, so -1 means
        /// no user is known.
        /// </summary>
        public int CurrentUserId
        {
            get
            {
                if (WebSecurity.CurrentUserId != -1)
                {
                    return WebSecurity.CurrentUserId;
                }
                if (HttpContext.Current.Session["CurrentUserId"] != null)
                {
                    return (int)HttpContext.Current.Session["CurrentUserId"];
                }
                else
                {
                    return -1;
                }
            }
            set
            {
                HttpContext.Current.Session["CurrentUserId"] = value;
            }
        }

        /// <summary>
        /// Lists profiles not flagged as deleted, newest id first, and fills PartnerName with one
        /// partner lookup per profile; a profile without a matching partner keeps its own
        /// PartnerName.
        /// </summary>
        public List<UserProfile> UserProfiles
        {
            get
            {
                var list = userProfilesRepo.FindBy(x => x.IsDeleted == null || x.IsDeleted.Value == false).OrderByDescending(x => x.UserId).ToList();
                foreach (var profile in list)
                {
                    var partner = warehouseProPartnersRepo.FindBy(x => x.ID == profile.PartnerID).FirstOrDefault();
                    if (partner != null)
                        profile.PartnerName = partner.Company;
                }
                return list;
            }
        }

        /// <summary>
        /// Извлича ценоваата група на потребителя от WarehousePro
        /// </summary>
        public Telbebex.Common.CommonModule.GoodPriceGroup GetPriceGroup()
        {
            // Anonymous visitors get the configured price group name, parsed case-insensitively
            // into the enum; an unknown name makes Enum.Parse throw.
            if (!IsAuthenticated)
            {
                return (Telbebex.Common.CommonModule.GoodPriceGroup)Enum.Parse(typeof(Telbebex.Common.CommonModule.GoodPriceGroup), StoreConfiguration.Configuration.PriceGroup, true);
            }

            // Both tables are loaded in full and joined in memory; a profile whose PartnerID
            // matches no partner drops out of the join and yields null here.
            int? PriceGroup = userProfilesRepo.GetAll().ToList()
                .Join(warehouseProPartnersRepo.GetAll().ToList(),
                    x => x.PartnerID,
                    y => y.ID,
                    (x, y) => new { x, y })
                    .Where(c => c.x.UserId == CurrentUserId)
                        .Select(c => c.y.PriceGroup)
                            .FirstOrDefault();

            // A stored value is cast straight to the enum, e.g. 2 becomes the member whose value
            // is 2; no row or a null partner group falls back to PriceOut1.
            if (PriceGroup.HasValue)
            {
                return (Telbebex.Common.CommonModule.GoodPriceGroup)PriceGroup.Value;
            }
            else
            {
                return Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut1;
            }
        }

        /// <summary>
        /// True only for a profile with this exact name whose flag is true, so an unknown name or a
        /// null flag counts as not deleted.
        /// </summary>
        public bool IsDeleted(string userName)
        {
            var profile = userProfilesRepo.FindBy(x => x.UserName == userName && x.IsDeleted == true).FirstOrDefault();
            if (profile != null) { return true; }
            return false;
        }

        /// <summary>
        /// Soft delete: the profile row stays, the name gets "_deleted_" and the tick count
        /// appended (e.g. "shop1" becomes "shop1_deleted_&lt;ticks&gt;"), which frees the original
        /// name for WebSecurity.UserExists, and the flag hides it from listings.
        /// </summary>
        public bool RemoveAccount(int userID)
        {
            var profile = userProfilesRepo.FindBy(x => x.UserId == userID).First();
            if (profile == null) { return false; }
            profile.UserName = String.Concat(profile.UserName, "_deleted_", DateTime.Now.Ticks);
            profile.IsDeleted = true;
            return userProfilesRepo.Save();
        }

        /// <summary>
        /// First throws when no profile has this id, so callers get an exception rather than null.
        /// </summary>
        public UserProfile GetUserProfileByID(int userID)
        {
            return userProfilesRepo.FindBy(x => x.UserId == userID).First();
        }

        /// <summary>
        /// Copies only the editable contact and company fields onto the stored profile and saves
        /// it; UserName, password and the deleted flag are left as stored.
        /// </summary>
        public bool SaveProfile(UserProfile profile)
        {
            var _profile = GetUserProfileByID(profile.UserId);

            _profile.UserType = profile.UserType;
            _profile.Company = profile.Company;
            _profile.Address = profile.Address;
            _profile.Phone = profile.Phone;
            _profile.Email = profile.Email;
            _profile.VatNumber = profile.VatNumber;
            _profile.Bulstat = profile.Bulstat;
            _profile.MOL = profile.MOL;
            _profile.PersonalNumber = profile.PersonalNumber;
            _profile.FirstName = profile.FirstName;
            _profile.SecondName = profile.SecondName;
            _profile.LastName = profile.LastName;
            _profile.PartnerID = profile.PartnerID;
            _profile.Country = profile.Country;
            _profile.City = profile.City;
            _profile.PostCode = profile.PostCode;

            return userProfilesRepo.Save();
        }

        /// <summary>
        /// The email must not be null because of Trim; matching is case-insensitive, ignores
        /// soft-deleted profiles and returns the first match or null.
        /// </summary>
        public string GetUserNameByEmail(string email)
        {
            email = email.Trim();
            var profile = userProfilesRepo.FindBy((x) => x.Email.ToLower() == email.ToLower() && (x.IsDeleted.HasValue == false || x.IsDeleted == false)).FirstOrDefault();
            if (profile == null) { return null; }

            return profile.UserName;
        }

        /// <summary>
        /// Fails only when the email belongs to a different user who is in the "User" role; an
        /// email held by a user outside that role does not block the profile.
        /// </summary>
        public OperationStatus ValidateProfile(UserProfile profile)
        {
            var userName = GetUserNameByEmail(profile.Email);
            if (userName != null && userName != profile.UserName)
            {
                if (Roles.IsUserInRole(userName, "User"))
                {
                    return new OperationStatus
                    {
                        Message = Resources.Dictionary.strAlertAccountDuplicateEmail,
                        Status = false
                    };
                }
            }
            return new OperationStatus { Status = true };
        }

        // Administration
        public OperationStatus LoginAdmin(LoginModel model)
        {
            // Administrators are looked up among non-deleted profiles first; without one, a
            // warehouse user with the same name can be turned into a local account.
            var profile = userProfilesRepo.FindBy(x => x.UserName == model.UserName && (x.IsDeleted == null || x.IsDeleted == false)).FirstOrDefault();
            if (profile == null)
            {
                // Only warehouse users with UserLevel above zero qualify; others get the invalid
                // name or password message.
                var warehouseUser = warehouseProUsersRepo.FindBy(x => x.Name == model.UserName).FirstOrDefault();
                if (warehouseUser != null && warehouseUser.UserLevel > 0)
                {
                    //create super user
                    RegisterOperationStatus regResult = RegisterHelper(new UserProfile {
                        UserName = warehouseUser.Name,
                        Password = Telbebex.Common.Crypto.DecryptText(warehouseUser.Password),
                        Email = GetRandomEmail(),
                        UserType = (byte)UserTypes.Person,
                        Address = " - ",
                        Phone = " - ",
                        PartnerID = StoreConfiguration.Configuration.DefaultPartnerID
                    }, 
                    false);

                    if (!regResult.Status)
                    {
                        return regResult;
                    }
                    // The role is added right after creation, before the login attempt.
                    Roles.AddUserToRole(model.UserName, "Administrator");
                    // If this login fails the new account and role remain, and the caller gets the
                    // invalid credentials message.
                    if (WebSecurity.Login(model.UserName, model.Password))
                    {
                        return new OperationStatus
                        {
                            Status = true
                        };
                    }
                }
                
                return new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertAccountInvalidUserNameOrPassword };
            }

            // An existing profile is checked against the deleted flag again before the password is
            // verified, and RememberMe controls the persistent cookie.
            if (!IsDeleted(model.UserName) && WebSecurity.Login(model.UserName, model.Password, persistCookie: model.RememberMe))
            {
                return new OperationStatus
                {
                    Status = true
                };
            }

            return new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertAccountInvalidUserNameOrPassword };
        }

        public OperationStatus RegisterAdmin(UserProfile model)
        {
            // Registration sends no notification email; the Administrator role is added only when
            // creation succeeded.
            OperationStatus regResult = RegisterHelper(model, false);

            if (regResult.Status)
            {
                Roles.AddUserToRole(model.UserName, "Administrator");
            }
            return regResult;
        }

        // Public - non administrative
        public OperationStatus LoginPublic(LoginModel model)
        {
            bool status = false;

            // A deleted account fails without calling WebSecurity.Login; no message is set on any
            // failure.
            status = IsDeleted(model.UserName);
            
            if (!status)
            {
                status = WebSecurity.Login(model.UserName, model.Password, persistCookie: model.RememberMe);
            }
            else status = false;
            
            return new OperationStatus
            {
                Status = status
            };
        }

        public RegisterOperationStatus RegisterPublic(UserProfile model)
        {
            // Public sign-up sends the credentials email, adds the "User" role and logs the new
            // user in without a persistent cookie.
            RegisterOperationStatus regResult = RegisterHelper(model);

            if (regResult.Status)
            {
                Roles.AddUserToRole(model.UserName, "User");
                WebSecurity.Login(model.UserName, model.Password);
            }
            return regResult;
        }

        public void LogOut()
        {
            // Signs out of forms authentication and also clears the session, which drops the
            // IsAuthenticated and CurrentUserId fallbacks.
            WebSecurity.Logout();
            HttpContext.Current.Session.Clear();
        }

        public OperationStatus ChangePasswordAdmin(ChangePasswordModel model)
        {
            Boolean changePasswordSucceeded;
            // Status mirrors WebSecurity.ChangePassword; no message is set.
            changePasswordSucceeded = WebSecurity.ChangePassword(model.UserName, model.OldPassword, model.NewPassword);

            return new OperationStatus
            {
                Status = changePasswordSucceeded
            };
        }

        public OperationStatus ChangePasswordPublic(ChangePasswordModel model)
        {
            Boolean changePasswordSucceeded;
            // Same as the admin variant: only the success flag is returned.
            changePasswordSucceeded = WebSecurity.ChangePassword(model.UserName, model.OldPassword, model.NewPassword);

            return new OperationStatus
            {
                Status = changePasswordSucceeded
            };
        }

        public string LoggedUserName()
        {
            // Uses the combined IsAuthenticated check and returns an empty string when no user is
            // known.
            if (IsAuthenticated)
            {
                return WebSecurity.CurrentUserName;
            }
            else
            {
                return "";
            }
        }

        public OperationStatus ResetPasswordPublic(String email)
        {
            var userName = GetUserNameByEmail(email);

            OperationStatus status = new OperationStatus();

            // The new password is the first 10 characters of a GUID string, e.g.
            // "3f2504e0-4f89-..." gives "3f2504e0-4", eight hex digits, a hyphen and one more
            // digit.
            var newPassword = Guid.NewGuid().ToString().Substring(0, 10);
            
            if (!String.IsNullOrEmpty(userName))
            {
                // The reset token is valid for 1440 minutes and is used at once below.
                var token = WebSecurity.GeneratePasswordResetToken(userName, 1440); // 24 hours

                CustomMailer mailer = new CustomMailer();
                var _content = String.Format(EmailTemplatesManager.GetTemplateData("ResetForgottenPassword.html"), userName, newPassword);
                var config = mailer.Init(StoreConfiguration.Configuration, Resources.Dictionary.strMessageResetPasswordSubject, _content, email, false);

                // The password is reset before the email is sent.
                status.Status = WebSecurity.ResetPassword(token, newPassword);

                bool sendMail = mailer.SendMail(config);

                // A failed email takes precedence in the message, naming the configured admin
                // addresses, even when Status is true.
                if (!sendMail)
                {
                    status.Message = String.Format(Resources.Dictionary.strAlertNotificationEmailFailed, StoreConfiguration.Configuration.SmtpAdminEmailsList);
                }
                else if (status.Status)
                {
                    status.Message = Resources.Dictionary.strAlertPasswordResetSuccessful;
                }
                else
                {
                    status.Message = Resources.Dictionary.strAlertPasswordResetFailed;
                }
            }
            else
            {
                // An email that matches no active profile fails without a token or email.
                status.Status = false;
                status.Message = Resources.Dictionary.strAlertPasswordResetEmailIsInvalid;
            }
            return status;
        }

        /// <summary>
        /// Checks the Change Password section fullfilment.
        /// </summary>
        private bool CheckChangePassword(EditProfileModel model)
        {
            // The password section counts as filled when any of its three fields is non-null.
            return (model.OldPassword!=null || model.NewPassword!=null || model.RepeatPassword!=null);
        }

        /// <summary>
        /// Starts from success and changes to failure only at a password or save error.
        /// </summary>
        public OperationStatus EditProfilePublic(EditProfileModel model)
        {
            OperationStatus status = new OperationStatus();
            status.Status = true;
            status.Message = "Edit successfull!";

            if (CheckChangePassword(model))
            {
                // Both new passwords must match before WebSecurity.ChangePassword is tried; a
                // false result from it is reported as a wrong old password.
                if (model.NewPassword == model.RepeatPassword)
                {
                    if (!WebSecurity.ChangePassword(HttpContext.Current.User.Identity.Name, model.OldPassword, model.NewPassword))
                    {
                        status.Status = false;
                        status.Message = Resources.Dictionary.strOldPasswordDontMatch;
                        return status;
                    }
                }
                else
                {
                    status.Status = false;
                    status.Message = Resources.Dictionary.strVerifyPasswordDontMatch;
                    return status;
                }
            }

            // The profile is rebuilt for the logged-in user, and the PartnerID is taken from the
            // stored profile so this edit cannot change the partner.
            var user_id = WebSecurity.GetUserId(HttpContext.Current.User.Identity.Name);
            var _model = GetUserProfileByID(user_id);
            var profile = new UserProfile(model, user_id, HttpContext.Current.User.Identity.Name, _model.PartnerID);

            // Status becomes the save result; on failure the message is replaced with the edit
            // error text.
            status.Status = SaveProfile(profile);
            if (!status.Status)
            {
                status.Message = Resources.Dictionary.strAlertEditError;
            }
            return status;
        }
    }
}
