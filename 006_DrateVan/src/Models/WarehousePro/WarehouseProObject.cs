/*
 * Maps the Objects table with a database-generated ID, a name and a Deleted marker stored as an
 * int rather than a bool.
 */
namespace DrateVan.Models.WarehousePro
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

	// Таблица Objects
	[Table("Objects")]
    public class WarehouseProObject
	{
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }
        public string Name { get; set; }
        public int Deleted { get; set; }
	}
}
