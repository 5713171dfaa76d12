/*
 * Maps the Partners table: a database-generated ID, code and company name, an optional price
 * group, a discount stored as a double, and an integer Deleted marker.
 */
namespace DrateVan.Models.WarehousePro
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;

    // Таблица Партнеров
    [Table("Partners")]
    public class WarehouseProPartner
    {
        #region Constructors

        public WarehouseProPartner() { }

        #endregion
        #region Properties

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        [Key]
        public int ID { get; set; }
        public string Code { get; set; }
        public string Company { get; set; }
        /// <summary>
        /// Nullable, so a partner may have no price group at all.
        /// </summary>
        public Nullable<int> PriceGroup { get; set; }
        public double Discount { get; set; }
        public int Deleted { get; set; }

        #endregion
    }
}
