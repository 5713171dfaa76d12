/*
 * Entity for a row of the StoreOrders table, holding the order number, time, cart data, delivery
 * address and method, status and the owning user. Delivery method and status are stored as plain
 * numbers. Unmapped wrappers turn them into an enum or a localized label, so only the numeric
 * columns reach the database.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;
using System.Xml.Serialization;


namespace DrateVan.Models.Orders
{
    [Table("StoreOrders")]
    public class StoreOrder
    {
        [Key, DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID
        {
            get;
            set;
        }

        public int OrderNumber
        {
            get;
            set;
        }

        public DateTime OrderRealTime
        {
            get;
            set;
        }

        public string ShoppingCartContent
        {
            get;
            set;
        }

        public string ShoppingCartSerialized
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string DeliveryCountry
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string DeliveryCity
        {
            get;
            set;
        }

        public string DeliveryAddress
        {
            get;
            set;
        }

        [MaxLength(100)]
        public string DeliveryPostCode
        {
            get;
            set;
        }

        /// <summary>
        /// The DeliveryMethod wrapper below casts any integer stored here straight to the enum, so
        /// values the enum doesn't name pass through as bare numbers.
        /// </summary>
        public int DeliveryMethodAsInt
        {
            get;
            set;
        }

        [NotMapped]
        public DeliveryMethod DeliveryMethod
        {
            get
            {
                return (DeliveryMethod)DeliveryMethodAsInt;
            }
            set
            {
                DeliveryMethodAsInt = (int)value;
            }
        }

        public byte Status
        {
            get;
            set;
        }

        /// <summary>
        /// Reads the Status byte as OrderStatus: Processed, Processing and Canceled get their own
        /// localized text, and any other byte falls to the not-processed text.
        /// </summary>
        [NotMapped]
        public string StatusName
        {
            get
            {
                switch ((OrderStatus)Status)
                {
                    case OrderStatus.Processed: return Resources.Dictionary.strOrderStatusProcessed;
                    case OrderStatus.Processing: return Resources.Dictionary.strOrderStatusProcessing;
                    case OrderStatus.Canceled: return Resources.Dictionary.strOrderStatusCanceled;
                    default: return Resources.Dictionary.strOrderStatusNotProcessed;
                }
            }
        }

        public int UserID
        {
            get;
            set;
        }

        /// <summary>
        /// Navigation to the user whose key sits in UserID; Entity Framework loads it through that
        /// foreign key.
        /// </summary>
        [ForeignKey("UserID")]
        public UserProfile UserProfile
        {
            get;
            set;
        }

        public bool IsDeleted
        {
            get;
            set;
        }
    }
}
