/*
 * Distinguishes company users from person users, numbered 1 and 2, so the default zero matches
 * neither.
 */
namespace DrateVan.Models
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Web;
    using Resources;
    using System.Web.Security;

    public enum UserTypes
    {
        Company = 1,
        Person = 2
    }
}
