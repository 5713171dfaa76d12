/*
 * Entity Framework entity, mapped to the StoreQuickOrders table, for a short order: one product by
 * ID plus the buyer's name and phone, under a key the database assigns. Status is stored as a
 * byte, and the unmapped StatusName property turns it into a localized label.
 */
using System.ComponentModel.DataAnnotations.Schema;
namespace DrateVan.Models.Orders
{
    [Table("StoreQuickOrders")]
    public class QuickOrder
    {
        [System.ComponentModel.DataAnnotations.Key]
        [DatabaseGenerated(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }
        
        public int ProductID { get; set; }
        
        /// <summary>
        /// Ties the Product navigation to the ProductID column, so both describe the same product.
        /// </summary>
        [ForeignKey("ProductID")]
        public virtual WarehousePro.StoreItem Product { get; set; }        

        //Buyer of the order
        public string BuyerName { get; set; }

        public string BuyerPhone { get; set; }

        public System.DateTime OrderRealTime { get; set; }

        public byte Status { get; set; }

        public bool IsDeleted { get; set; }
      
        /// <summary>
        /// Computed on each read and never stored; Entity Framework skips it when mapping.
        /// </summary>
        [NotMapped]
        public string StatusName
        {
            get
            {
                // The stored byte is cast to OrderStatus. Any value other than Processed,
                // Processing or Canceled, including a byte with no matching enum member, falls to
                // the default and reads as not processed.
                switch ((OrderStatus)this.Status)
                {
                    case OrderStatus.Processed:
                        return Resources.Dictionary.strOrderStatusProcessed;
                    case OrderStatus.Processing:
                        return Resources.Dictionary.strOrderStatusProcessing;
                    case OrderStatus.Canceled:
                        return Resources.Dictionary.strOrderStatusCanceled;
                    default:
                        return Resources.Dictionary.strOrderStatusNotProcessed;
                }
            }
        }
    }
}
