/*
 * Maps the Users table with a generated ID, a name, a password column, a numeric user level and an
 * integer Deleted marker.
 */
namespace DrateVan.Models.WarehousePro
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

	// Таблица Users
	[Table("Users")]
    public class WarehouseProUser
	{
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        [Key]
        public int ID { get; set; }
        public string Name { get; set; }
        public string Password { get; set; }
        public int UserLevel { get; set; }
        public int Deleted { get; set; }
	}
}
