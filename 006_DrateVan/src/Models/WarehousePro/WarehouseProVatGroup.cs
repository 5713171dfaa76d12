/*
 * Maps the VATGroups table: a generated ID, a code and a name, with the VAT value stored as a
 * double.
 */
namespace DrateVan.Models.WarehousePro
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

	// Таблица групп ДДС
	[Table("VATGroups")]
    public class WarehouseProVatGroup
	{
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public double VATValue { get; set; }
    }
}
