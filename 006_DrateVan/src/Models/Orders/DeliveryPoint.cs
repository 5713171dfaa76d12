/*
 * Maps a delivery destination and its price to the StoreDeliveryPoints table, with ID assigned by
 * the database on insert.
 */
using System;
using System.Web;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace DrateVan.Models.Orders
{
    [Table("StoreDeliveryPoints")]
    public class DeliveryPoint
    {
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        [Key]
        public int ID { get; set; }

        /// <summary>
        /// Range checks that the price is not negative; Required cannot fail on a non-nullable
        /// decimal.
        /// </summary>
        [Required]
        [Range(0, Double.MaxValue)]
        public decimal DeliveryPrice { get; set; }

        [Required]
        public string DeliveryCountry { get; set; }

        [Required]
        public string DeliveryCity { get; set; }

        [Required]
        public string DeliveryAddress { get; set; }

        [Required]
        public string DeliveryPostCode { get; set; }
    }
}
