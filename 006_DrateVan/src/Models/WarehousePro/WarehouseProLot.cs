/*
 * Maps rows of the Lots table, whose ID column is exposed as LotID, alongside serial number,
 * location and lot text.
 */
namespace DrateVan.Models.WarehousePro
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

	// Таблица Lots
	[Table("Lots")]
	public class WarehouseProLot
	{
        [Key]
        [Column("ID")]
		public int LotID { get; set; }
        public string SerialNo { get; set; }
        public string Location { get; set; }
        public string Lot { get; set; }
	}
}
