/*
 * Defines payment processors numbered 1 to 6 and payment statuses numbered 0 to 5, with Open at
 * zero and so the default.
 */
namespace DrateVan.Models.Payments
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

    public enum PaymentProcessor_
    {
        Epay = 1,
        Paypal = 2,
        PaymentOnDelivery = 3,
        PaymentByBank = 4,
        PaymentInPlace = 5,
        Interkassa = 6
    }

    public enum PaymentStatus
    {
        Open = 0,
        Paid = 1,
        Expired = 2,
        Denied = 3,
        Rejected = 4,
        Other = 5
    }
}
