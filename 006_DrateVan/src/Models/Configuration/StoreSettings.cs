/*
 * Stores one string value per unique string key, as a row of the StoreSettings table.
 */
namespace DrateVan.Models.Configuration
{
    using System.ComponentModel.DataAnnotations.Schema;
    using System.ComponentModel.DataAnnotations;

    [Table("StoreSettings")]
    public class StoreSettings
    {
        [Key]
        public string Key { get; set; }

        public string Value { get; set; }
    }
}
