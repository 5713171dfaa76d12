/*
 * Authentication setup hook whose method body registers nothing when called.
 */
using System.Web;

namespace DrateVan
{
    public static class AuthConfig
    {
        public static void RegisterAuth()
        {

        }
    }
}
