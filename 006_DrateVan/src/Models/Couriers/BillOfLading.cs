/*
 * Maps a courier bill of lading to the StoreBillOfLadings table. Each row links an order id to the
 * courier's numeric bill id, the courier name and a deadline.
 */
namespace DrateVan.Models.Couriers
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.ComponentModel.DataAnnotations;

    /// <summary>
    /// Bill of lading
    /// </summary>
    [Table("StoreBillOfLadings")]
    public class BillOfLading
    {
        [Key]
        public int ID { get; set; }

        public int OrderId { get; set; }

        public long BolId { get; set; }

        public DateTime Deadline { get; set; }

        public string CourierName { get; set; }
    }
}
