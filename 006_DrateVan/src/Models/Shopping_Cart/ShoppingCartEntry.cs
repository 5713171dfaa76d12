/*
 * Stores a shopping cart in StoreShoppingCarts as a single content string, with creation and
 * expiry times.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace DrateVan.Models.Shopping_Cart
{
    [Table("StoreShoppingCarts")]
    public class ShoppingCartEntry
    {
        /// <summary>
        /// Because the key is the user's Guid, each user has at most one cart row.
        /// </summary>
        [Key]
        public Guid UserID { get; set; }
        
        public String ShoppingCartContent { get; set; }

        public DateTime DateCreated { get; set; }

        /// <summary>
        /// Entry expiration date.
        /// </summary>
        public DateTime ExpirationDate { get; set; }
    }
}
