/*
 * Maps rows of the CurrencieOnSite table: a currency ID with a position and an enabled flag.
 */
using System.ComponentModel.DataAnnotations;

namespace DrateVan.Models.Currency
{
    using System.ComponentModel.DataAnnotations.Schema;

    [Table("CurrencieOnSite")]
    public class CurrencyOnSite
	{
		[Key]
		public int ID { get; set; }
		public int IDCurrency { get; set; }
		public int Position { get; set; }
		public bool Enabled { get; set; }
	}

}
