/*
 * Maps rows of the Currencies table: a database-generated ID, a currency code of at most three
 * characters, a description of up to 255, and an exchange rate stored as a double.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace DrateVan.Models.WarehousePro
{
    [Table("Currencies")]
    public class WarehouseProCurrency
    {
        [Key, DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID
        {
            get;
            set;
        }

        [MaxLength(3)]
        public string Currency
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string Description
        {
            get;
            set;
        }

        public double ExchangeRate
        {
            get;
            set;
        }
    }
}
