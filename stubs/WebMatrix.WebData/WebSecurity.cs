// Stand-in for WebMatrix.WebData.WebSecurity (SimpleMembership): only the members 006_DrateVan
// calls. Accounts are rows of the caller's user table with a salted PBKDF2 password row beside
// them; signing in is a forms-authentication cookie.
using System;
using System.Linq;
using System.Security.Cryptography;
using System.Web;
using System.Web.Security;

namespace WebMatrix.WebData
{
    public static class WebSecurity
    {
        private static MembershipStore store;

        internal static MembershipStore Store
        {
            get
            {
                if (store == null)
                {
                    throw new InvalidOperationException("You must call the \"WebSecurity.InitializeDatabaseConnection\" method before you call any other method of the \"WebSecurity\" class.");
                }
                return store;
            }
        }

        public static bool Initialized
        {
            get { return store != null; }
        }

        public static void InitializeDatabaseConnection(string connectionStringName, string userTableName, string userIdColumn, string userNameColumn, bool autoCreateTables)
        {
            Initialize(MembershipStore.FromConnectionStringName(connectionStringName, userTableName, userIdColumn, userNameColumn), autoCreateTables);
        }

        public static void InitializeDatabaseConnection(string connectionString, string providerName, string userTableName, string userIdColumn, string userNameColumn, bool autoCreateTables)
        {
            Initialize(new MembershipStore(connectionString, providerName, userTableName, userIdColumn, userNameColumn), autoCreateTables);
        }

        private static void Initialize(MembershipStore newStore, bool autoCreateTables)
        {
            if (store != null)
            {
                throw new InvalidOperationException("The \"WebSecurity.InitializeDatabaseConnection\" method can be called only once.");
            }
            if (autoCreateTables)
            {
                newStore.CreateTables(true);
            }
            store = newStore;
        }

        public static bool IsAuthenticated
        {
            get
            {
                var context = HttpContext.Current;
                return context != null && context.Request.IsAuthenticated;
            }
        }

        public static string CurrentUserName
        {
            get
            {
                var context = HttpContext.Current;
                return context != null && context.User != null ? context.User.Identity.Name : string.Empty;
            }
        }

        public static int CurrentUserId
        {
            get { return IsAuthenticated ? GetUserId(CurrentUserName) : -1; }
        }

        public static int GetUserId(string userName)
        {
            return Store.GetUserId(userName);
        }

        public static bool UserExists(string userName)
        {
            return GetUserId(userName) != -1;
        }

        /// <summary>
        /// Adds the user row with the given column values and its password row; returns no token
        /// (confirmation tokens are not kept).
        /// </summary>
        public static string CreateUserAndAccount(string userName, string password, object propertyValues = null, bool requireConfirmationToken = false)
        {
            var s = Store;
            if (string.IsNullOrEmpty(userName))
            {
                throw new MembershipCreateUserException(MembershipCreateStatus.InvalidUserName);
            }
            if (string.IsNullOrEmpty(password))
            {
                throw new MembershipCreateUserException(MembershipCreateStatus.InvalidPassword);
            }
            if (s.GetUserId(userName) != -1)
            {
                throw new MembershipCreateUserException(MembershipCreateStatus.DuplicateUserName);
            }

            var properties = propertyValues == null
                ? new System.Reflection.PropertyInfo[0]
                : propertyValues.GetType().GetProperties().Where(p => p.GetIndexParameters().Length == 0).ToArray();
            var columns = s.UserNameColumn;
            var names = "@p0";
            var values = new object[properties.Length + 1];
            values[0] = userName;
            for (int i = 0; i < properties.Length; i++)
            {
                columns += ", [" + properties[i].Name.Replace("]", "]]") + "]";
                names += ", @p" + (i + 1);
                var value = properties[i].GetValue(propertyValues, null);
                values[i + 1] = value != null && value.GetType().IsEnum ? Convert.ChangeType(value, Enum.GetUnderlyingType(value.GetType())) : value;
            }

            try
            {
                s.Execute("INSERT INTO " + s.UserTable + " (" + columns + ") VALUES (" + names + ")", values);
            }
            catch (System.Data.Common.DbException ex)
            {
                throw new MembershipCreateUserException(ex.Message, ex);
            }

            var salt = MembershipStore.NewSalt();
            s.Execute("INSERT INTO " + MembershipStore.MembershipTable +
                      " (UserId, CreateDate, Password, PasswordSalt, PasswordChangedDate) VALUES (@p0, @p1, @p2, @p3, @p1)",
                      s.GetUserId(userName), DateTime.UtcNow, MembershipStore.Hash(password, salt), salt);
            return null;
        }

        private static bool CheckPassword(int userId, string password)
        {
            if (userId == -1)
            {
                return false;
            }
            var s = Store;
            var salt = s.Scalar("SELECT PasswordSalt FROM " + MembershipStore.MembershipTable + " WHERE UserId = @p0", userId) as string;
            var hash = s.Scalar("SELECT Password FROM " + MembershipStore.MembershipTable + " WHERE UserId = @p0", userId) as string;
            return salt != null && hash != null && hash == MembershipStore.Hash(password, salt);
        }

        private static void SetPassword(int userId, string newPassword)
        {
            var salt = MembershipStore.NewSalt();
            Store.Execute("UPDATE " + MembershipStore.MembershipTable +
                          " SET Password = @p0, PasswordSalt = @p1, PasswordChangedDate = @p2 WHERE UserId = @p3",
                          MembershipStore.Hash(newPassword, salt), salt, DateTime.UtcNow, userId);
        }

        /// <summary>
        /// Only the password is checked: unlike SimpleMembership, no confirmation flag is required
        /// and failed attempts are not counted.
        /// </summary>
        public static bool Login(string userName, string password, bool persistCookie = false)
        {
            if (!CheckPassword(GetUserId(userName), password))
            {
                return false;
            }
            FormsAuthentication.SetAuthCookie(userName, persistCookie);
            return true;
        }

        public static void Logout()
        {
            FormsAuthentication.SignOut();
        }

        public static bool ChangePassword(string userName, string currentPassword, string newPassword)
        {
            var userId = GetUserId(userName);
            if (string.IsNullOrEmpty(newPassword) || !CheckPassword(userId, currentPassword))
            {
                return false;
            }
            SetPassword(userId, newPassword);
            return true;
        }

        public static string GeneratePasswordResetToken(string userName, int tokenExpirationInMinutesFromNow = 1440)
        {
            var userId = GetUserId(userName);
            if (userId == -1)
            {
                throw new InvalidOperationException("No user found was found that has the name \"" + userName + "\".");
            }
            var bytes = new byte[16];
            using (var rng = RandomNumberGenerator.Create())
            {
                rng.GetBytes(bytes);
            }
            var token = HttpServerUtility.UrlTokenEncode(bytes);
            Store.Execute("UPDATE " + MembershipStore.MembershipTable +
                          " SET PasswordVerificationToken = @p0, PasswordVerificationTokenExpirationDate = @p1 WHERE UserId = @p2",
                          token, DateTime.UtcNow.AddMinutes(tokenExpirationInMinutesFromNow), userId);
            return token;
        }

        public static bool ResetPassword(string passwordResetToken, string newPassword)
        {
            if (string.IsNullOrEmpty(passwordResetToken) || string.IsNullOrEmpty(newPassword))
            {
                return false;
            }
            var userId = Store.Scalar("SELECT UserId FROM " + MembershipStore.MembershipTable +
                                      " WHERE PasswordVerificationToken = @p0 AND PasswordVerificationTokenExpirationDate > @p1",
                                      passwordResetToken, DateTime.UtcNow);
            if (userId == null)
            {
                return false;
            }
            SetPassword(Convert.ToInt32(userId), newPassword);
            Store.Execute("UPDATE " + MembershipStore.MembershipTable +
                          " SET PasswordVerificationToken = NULL, PasswordVerificationTokenExpirationDate = NULL WHERE UserId = @p0",
                          userId);
            return true;
        }
    }
}
