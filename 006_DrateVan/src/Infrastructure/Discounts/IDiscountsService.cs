/*
 * Declares a discounts service contract that requires no members of implementers.
 */
namespace DrateVan.Infrastructure.Discounts
{
    using DrateVan.Models.Shopping_Cart;
    using DrateVan.Models.ViewModels;

    public interface IDiscountsService
    {
    }
}
