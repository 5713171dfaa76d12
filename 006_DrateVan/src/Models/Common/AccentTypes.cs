/*
 * Lists three accent kinds: promotion, top sales and top rating, numbered from zero.
 */
namespace DrateVan.Models.Common
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;

    public enum AccentTypes
    {
        Promotion,
        TopProductSales,
        TopProductRate
    }
}
