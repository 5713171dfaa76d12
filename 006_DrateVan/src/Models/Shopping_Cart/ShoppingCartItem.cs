namespace DrateVan.Models.Shopping_Cart
{
    /// <summary>
    /// Only ItemID and Qtty are stored in the cookie; the item and lot are loaded later.
    /// </summary>
    public class ShoppingCartItem
    {
        //Properties for serializing the cart as JSON cookie:
        public int ItemID { get; set; }
        public int Qtty { get; set; }

        //item row
        public double ItemRowTotal
        {
            get
            {
                // Needs WarehouseProItem to be loaded; a null item throws here. Example: Qtty 3 at
                // 4.5 gives 13.5.
                return this.Qtty * this.WarehouseProItem.PriceOutCurrency;
            }
        }
        // Actual item from WarehousePro
        public WarehousePro.StoreItem WarehouseProItem { get; set; }
        public WarehousePro.WarehouseProLot Lot { get; set; }

    }

    public class CartItemData
    {
        public int Qtty { get; set; }
        public WarehousePro.WarehouseProLot Lot { get; set; }
    }
}
