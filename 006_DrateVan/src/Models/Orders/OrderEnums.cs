/*
 * Defines delivery methods numbered from 1 and order statuses numbered from 0, where NotProcessed
 * is the default value.
 */
namespace DrateVan.Models.Orders
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;
	using DrateVan.Models.Shopping_Cart;

    public enum DeliveryMethod
    {
        SpeedyCourier = 1,
        DeliveryPoint,
        Post
    }

    public enum  OrderStatus
    {
        NotProcessed = 0,
        Processed,
        Processing,
        Canceled
    }
}
