/*
 * Maps rows of the Store table, each tying a good to an object with quantity and price as float,
 * plus lot text, lot ID and lot order.
 */
namespace DrateVan.Models.WarehousePro
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

    [Table("Store")]
    public class WarehouseProStore
    {
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }
        public int ObjectID { get; set; }
        public int GoodID { get; set; }
        public float Qtty { get; set; }
        public float Price { get; set; }
        public string Lot { get; set; }
        public int LotID { get; set; }        
        public int LotOrder { get; set; }
    }
}
