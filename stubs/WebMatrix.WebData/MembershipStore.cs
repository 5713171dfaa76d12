// Stand-in for the storage of WebMatrix.WebData's SimpleMembership: the user table named by the
// caller (StoreUserProfile for the store) and three tables of its own for passwords, roles and the
// users in roles. Plain ADO.NET through the provider the caller names (System.Data.SqlClient for
// the store); every value goes in as a parameter, only the caller's table and column names are
// written into the text.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.Common;
using System.Security.Cryptography;

namespace WebMatrix.WebData
{
    internal sealed class MembershipStore
    {
        internal const string MembershipTable = "webpages_Membership";
        internal const string RolesTable = "webpages_Roles";
        internal const string UsersInRolesTable = "webpages_UsersInRoles";

        private readonly DbProviderFactory factory;
        private readonly string connectionString;

        internal MembershipStore(string connectionString, string providerName, string userTable, string userIdColumn, string userNameColumn)
        {
            this.connectionString = connectionString;
            this.factory = DbProviderFactories.GetFactory(string.IsNullOrEmpty(providerName) ? "System.Data.SqlClient" : providerName);
            UserTable = Quote(userTable);
            UserIdColumn = Quote(userIdColumn);
            UserNameColumn = Quote(userNameColumn);
        }

        internal static MembershipStore FromConnectionStringName(string name, string userTable, string userIdColumn, string userNameColumn)
        {
            var setting = ConfigurationManager.ConnectionStrings[name];
            if (setting == null)
            {
                throw new InvalidOperationException("Connection string \"" + name + "\" was not found.");
            }
            return new MembershipStore(setting.ConnectionString, setting.ProviderName, userTable, userIdColumn, userNameColumn);
        }

        internal string UserTable { get; private set; }
        internal string UserIdColumn { get; private set; }
        internal string UserNameColumn { get; private set; }

        private static string Quote(string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }

        internal DbConnection Open()
        {
            var connection = factory.CreateConnection();
            connection.ConnectionString = connectionString;
            connection.Open();
            return connection;
        }

        internal object Scalar(string sql, params object[] values)
        {
            using (var connection = Open())
            using (var command = Command(connection, sql, values))
            {
                var result = command.ExecuteScalar();
                return result == DBNull.Value ? null : result;
            }
        }

        internal int Execute(string sql, params object[] values)
        {
            using (var connection = Open())
            using (var command = Command(connection, sql, values))
            {
                return command.ExecuteNonQuery();
            }
        }

        internal List<string> Strings(string sql, params object[] values)
        {
            var result = new List<string>();
            using (var connection = Open())
            using (var command = Command(connection, sql, values))
            using (var reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    result.Add(Convert.ToString(reader.GetValue(0)));
                }
            }
            return result;
        }

        /// <summary>Values are bound in order to @p0, @p1, ...</summary>
        internal DbCommand Command(DbConnection connection, string sql, object[] values)
        {
            var command = connection.CreateCommand();
            command.CommandText = sql;
            for (int i = 0; i < values.Length; i++)
            {
                var parameter = command.CreateParameter();
                parameter.ParameterName = "@p" + i;
                parameter.Value = values[i] ?? DBNull.Value;
                command.Parameters.Add(parameter);
            }
            return command;
        }

        internal void CreateTables(bool withUserTable)
        {
            if (withUserTable)
            {
                Execute("IF OBJECT_ID(N'" + UserTable.Trim('[', ']') + "') IS NULL CREATE TABLE " + UserTable +
                        " (" + UserIdColumn + " INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " + UserNameColumn + " NVARCHAR(56) NOT NULL UNIQUE)");
            }
            // Unlike SimpleMembership's webpages_Membership, this table has no ConfirmationToken,
            // IsConfirmed or password-failure columns, so a database created here lacks them.
            Execute("IF OBJECT_ID(N'" + MembershipTable + "') IS NULL CREATE TABLE " + MembershipTable +
                    " (UserId INT NOT NULL PRIMARY KEY, CreateDate DATETIME NULL, Password NVARCHAR(128) NOT NULL," +
                    " PasswordSalt NVARCHAR(128) NOT NULL, PasswordChangedDate DATETIME NULL," +
                    " PasswordVerificationToken NVARCHAR(128) NULL, PasswordVerificationTokenExpirationDate DATETIME NULL)");
            Execute("IF OBJECT_ID(N'" + RolesTable + "') IS NULL CREATE TABLE " + RolesTable +
                    " (RoleId INT IDENTITY(1,1) NOT NULL PRIMARY KEY, RoleName NVARCHAR(256) NOT NULL UNIQUE)");
            Execute("IF OBJECT_ID(N'" + UsersInRolesTable + "') IS NULL CREATE TABLE " + UsersInRolesTable +
                    " (UserId INT NOT NULL, RoleId INT NOT NULL, PRIMARY KEY (UserId, RoleId))");
        }

        internal int GetUserId(string userName)
        {
            var id = Scalar("SELECT " + UserIdColumn + " FROM " + UserTable + " WHERE " + UserNameColumn + " = @p0", userName);
            return id == null ? -1 : Convert.ToInt32(id);
        }

        internal static string NewSalt()
        {
            var bytes = new byte[16];
            using (var rng = RandomNumberGenerator.Create())
            {
                rng.GetBytes(bytes);
            }
            return Convert.ToBase64String(bytes);
        }

        /// <summary>
        /// Password holds only the Base64 of the 32 derived bytes, and the salt sits apart in
        /// PasswordSalt. SimpleMembership's Crypto.HashPassword stores a version byte, the salt and
        /// the key together in Password and leaves PasswordSalt empty, so a hash made by one does
        /// not verify in the other.
        /// </summary>
        internal static string Hash(string password, string salt)
        {
            using (var kdf = new Rfc2898DeriveBytes(password ?? "", Convert.FromBase64String(salt), 1000))
            {
                return Convert.ToBase64String(kdf.GetBytes(32));
            }
        }
    }
}
