/*
 * Checks ShoppingCart's totals, row changes and removal, validation, and its JSON and XML round
 * trips. Every cart is built the same way by Cart(), from items priced in PriceOut2, with the
 * exchange rate set to 1 so the expected totals equal the listed prices.
 */
using DrateVan.Models.Shopping_Cart;
using DrateVan.Models.WarehousePro;
using Xunit;
using static Telbebex.Common.CommonModule;

namespace DrateVan.Tests
{
    public class ShoppingCartTests
    {
        public ShoppingCartTests()
        {
            // ExchangeRate is static and shared by all tests. xUnit creates a new instance for
            // each test, so this runs again before every test builds a cart.
            WarehouseProConfiguration.ExchangeRate = 1;
        }

        private static StoreItem Item(int id, double price, double vat)
        {
            return new StoreItem { ID = id, Code = "C" + id, Name = "Item " + id, PriceOut2 = price, PriceGroup = GoodPriceGroup.PriceOut2, Vat = vat };
        }

        private static ShoppingCart Cart()
        {
            // Discount is a percentage: the totals test below takes 10% off.
            var cart = new ShoppingCart { Discount = 10 };
            cart.AddItem(1, "BGN", 1, Item(1, 10, 0.2), null);
            // Adding item 1 a second time raises its row to quantity 2 instead of adding a row, so
            // the cart ends with two rows.
            cart.AddItem(1, "BGN", 1, Item(1, 10, 0.2), null);
            cart.AddItem(1, "BGN", 1, Item(2, 5, 0.09), null);
            return cart;
        }

        [Fact]
        public void TotalsAddEachRowsVatThenTakeTheDiscount()
        {
            var cart = Cart();

            Assert.Equal(2, cart.Items.Count);
            Assert.Equal(2, cart.Items[0].Qtty);
            // Total is 2×10 + 5 = 25. VAT is 20×0.2 + 5×0.09 = 4.45. Adding them gives 29.45, and
            // 10% off that leaves 26.505.
            Assert.Equal(25m, cart.Total);
            Assert.Equal(4.45m, cart.Vat);
            Assert.Equal(26.505m, cart.TotalWithVatAndDiscount);
        }

        [Fact]
        public void ChangingAndRemovingRowsChangesTheTotals()
        {
            var cart = Cart();

            // This sets the quantity rather than adding to it: item 1 drops to 1, so the total is
            // 10 + 5 = 15.
            cart.UpdateItem(1, 1);
            Assert.Equal(15m, cart.Total);
            // A quantity of 0 removes the row, which is why removing item 2 afterwards returns
            // false.
            cart.UpdateItem(2, 0);
            Assert.Single(cart.Items);
            Assert.False(cart.RemoveItem(2));
            Assert.True(cart.RemoveItem(1));
            // Once the last row is gone, the empty cart fails validation.
            Assert.False(cart.ValidateShoppingCart().Status);
        }

        [Fact]
        public void TheCartKeptAsJsonComesBackWithItsTotals()
        {
            // The restored cart keeps its quantities, discount and totals, and passes validation.
            var restored = ShoppingCart.DeserializeFromJson(Cart().SerializeToJson());

            Assert.Equal(2, restored.Items[0].Qtty);
            Assert.Equal(26.505m, restored.TotalWithVatAndDiscount);
            Assert.True(restored.ValidateShoppingCart().Status);
            Assert.Equal(25m, ShoppingCart.DeserializeFromXml(Cart().SerializeToXml()).Total);
        }
    }
}
