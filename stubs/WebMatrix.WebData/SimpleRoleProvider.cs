// Stand-in for WebMatrix.WebData.SimpleRoleProvider: the role provider that Web.config names, so
// that System.Web.Security.Roles and [Authorize(Roles = ...)] work over the tables WebSecurity
// opened. Only the calls the store makes (create, add, check, list) are kept.
using System;
using System.Configuration.Provider;
using System.Linq;
using System.Web.Security;

namespace WebMatrix.WebData
{
    public class SimpleRoleProvider : RoleProvider
    {
        public override string ApplicationName { get; set; }

        private static MembershipStore Store
        {
            get { return WebSecurity.Store; }
        }

        private static object RoleId(string roleName)
        {
            return Store.Scalar("SELECT RoleId FROM " + MembershipStore.RolesTable + " WHERE RoleName = @p0", roleName);
        }

        public override void CreateRole(string roleName)
        {
            if (RoleId(roleName) != null)
            {
                throw new ProviderException("The role \"" + roleName + "\" already exists.");
            }
            Store.Execute("INSERT INTO " + MembershipStore.RolesTable + " (RoleName) VALUES (@p0)", roleName);
        }

        public override bool RoleExists(string roleName)
        {
            return RoleId(roleName) != null;
        }

        public override void AddUsersToRoles(string[] usernames, string[] roleNames)
        {
            foreach (var roleName in roleNames)
            {
                var roleId = RoleId(roleName);
                if (roleId == null)
                {
                    throw new ProviderException("The role \"" + roleName + "\" was not found.");
                }
                foreach (var userName in usernames)
                {
                    var userId = Store.GetUserId(userName);
                    if (userId == -1)
                    {
                        throw new ProviderException("The user \"" + userName + "\" was not found.");
                    }
                    if (!IsUserInRole(userName, roleName))
                    {
                        Store.Execute("INSERT INTO " + MembershipStore.UsersInRolesTable + " (UserId, RoleId) VALUES (@p0, @p1)", userId, roleId);
                    }
                }
            }
        }

        public override bool IsUserInRole(string username, string roleName)
        {
            return GetRolesForUser(username).Contains(roleName, StringComparer.OrdinalIgnoreCase);
        }

        public override string[] GetRolesForUser(string username)
        {
            var s = Store;
            return s.Strings("SELECT r.RoleName FROM " + MembershipStore.UsersInRolesTable + " ur JOIN " + MembershipStore.RolesTable +
                             " r ON r.RoleId = ur.RoleId JOIN " + s.UserTable + " u ON u." + s.UserIdColumn + " = ur.UserId WHERE u." +
                             s.UserNameColumn + " = @p0", username).ToArray();
        }

        public override string[] GetUsersInRole(string roleName)
        {
            var s = Store;
            return s.Strings("SELECT u." + s.UserNameColumn + " FROM " + MembershipStore.UsersInRolesTable + " ur JOIN " + MembershipStore.RolesTable +
                             " r ON r.RoleId = ur.RoleId JOIN " + s.UserTable + " u ON u." + s.UserIdColumn + " = ur.UserId WHERE r.RoleName = @p0",
                             roleName).ToArray();
        }

        public override string[] GetAllRoles()
        {
            return Store.Strings("SELECT RoleName FROM " + MembershipStore.RolesTable).ToArray();
        }

        /// <summary>
        /// This method and the two below throw NotSupportedException, whereas SimpleRoleProvider
        /// deletes roles, removes users from roles and finds users in a role.
        /// </summary>
        public override bool DeleteRole(string roleName, bool throwOnPopulatedRole)
        {
            throw new NotSupportedException();
        }

        public override void RemoveUsersFromRoles(string[] usernames, string[] roleNames)
        {
            throw new NotSupportedException();
        }

        public override string[] FindUsersInRole(string roleName, string usernameToMatch)
        {
            throw new NotSupportedException();
        }
    }
}
