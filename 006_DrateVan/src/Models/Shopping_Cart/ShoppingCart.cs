using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.Script.Serialization;
using System.Xml.Serialization;
using DrateVan.Models.Common;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Models.Shopping_Cart
{
    /// <summary>
    /// The customer's cart: the items with their quantities and lots, the customer's discount (a
    /// percentage of the total before VAT) and the currency of the prices.
    /// </summary>
    public class ShoppingCart
    {
        public ShoppingCart()
        {
            Items = new List<ShoppingCartItem>();
        }

        public List<ShoppingCartItem> Items { get; set; }

        /// <summary>Percent, e.g. 10 for ten percent off.</summary>
        public decimal Discount { get; set; }

        public string Currency { get; set; }

        public int CurrencyID { get; set; }

        /// <summary>The sum of the item rows (quantity times price), before VAT and discount.</summary>
        public decimal Total
        {
            get { return Items.Sum(x => Convert.ToDecimal(x.ItemRowTotal)); }
        }

        /// <summary>
        /// The VAT of the rows (each item's VAT rate, a fraction), nothing where the warehouse's
        /// prices already hold it.
        /// </summary>
        public decimal Vat
        {
            get
            {
                if (WarehouseProConfiguration.IsVatIncluded)
                {
                    return 0;
                }
                return Items.Sum(x => Convert.ToDecimal(x.ItemRowTotal) * Convert.ToDecimal(x.WarehouseProItem.Vat));
            }
        }

        /// <summary>What the customer pays: (total + VAT) less the discount percent.</summary>
        public decimal TotalWithVatAndDiscount
        {
            get { return (Total + Vat) * (1 - Discount / 100); }
        }

        /// <summary>
        /// Adds qtty of the item; the same item from the same lot adds to its row. The cart takes
        /// the currency given.
        /// </summary>
        public void AddItem(int qtty, string currency, int currencyID, StoreItem item, WarehouseProLot lot)
        {
            Currency = currency;
            CurrencyID = currencyID;
            var row = Items.FirstOrDefault(x => x.ItemID == item.ID && SameLot(x.Lot, lot));
            if (row != null)
            {
                row.Qtty += qtty;
                row.WarehouseProItem = item;
                return;
            }
            Items.Add(new ShoppingCartItem { ItemID = item.ID, Qtty = qtty, WarehouseProItem = item, Lot = lot });
        }

        private static bool SameLot(WarehouseProLot a, WarehouseProLot b)
        {
            return a == null ? b == null : b != null && a.LotID == b.LotID;
        }

        /// <summary>Sets the quantity of the item's rows; zero or less removes them.</summary>
        public void UpdateItem(int itemID, int qtty)
        {
            if (qtty <= 0)
            {
                RemoveItem(itemID);
                return;
            }
            foreach (var row in Items.Where(x => x.ItemID == itemID))
            {
                row.Qtty = qtty;
            }
        }

        public bool RemoveItem(int itemID)
        {
            return Items.RemoveAll(x => x.ItemID == itemID) > 0;
        }

        public void Empty()
        {
            Items.Clear();
        }

        /// <summary>An order needs at least one item, each with a quantity above zero.</summary>
        public OperationStatus ValidateShoppingCart()
        {
            if (Items.Count == 0 || Items.Any(x => x.Qtty <= 0 || x.WarehouseProItem == null))
            {
                return new OperationStatus { Status = false, Message = Resources.Dictionary.strAlertPleaseProvideCorrectData };
            }
            return new OperationStatus { Status = true };
        }

        /// <summary>One line an item: "code name qtty x price = row total currency".</summary>
        public override string ToString()
        {
            var text = new StringBuilder();
            foreach (var row in Items)
            {
                text.AppendFormat("{0} {1} {2} x {3:0.00} = {4:0.00} {5}", row.WarehouseProItem.Code, row.WarehouseProItem.Name,
                    row.Qtty, row.WarehouseProItem.PriceOutCurrency, row.ItemRowTotal, Currency).AppendLine();
            }
            return text.ToString();
        }

        /// <summary>The items as an HTML table, for the order e-mail.</summary>
        public string ToHtml()
        {
            var html = new StringBuilder("<table border=\"1\" cellpadding=\"3\"><tr><th>Code</th><th>Name</th><th>Qtty</th><th>Price</th><th>Total</th></tr>");
            foreach (var row in Items)
            {
                html.AppendFormat("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3:0.00}</td><td>{4:0.00}</td></tr>",
                    HttpUtility.HtmlEncode(row.WarehouseProItem.Code), HttpUtility.HtmlEncode(row.WarehouseProItem.Name),
                    row.Qtty, row.WarehouseProItem.PriceOutCurrency, row.ItemRowTotal);
            }
            return html.Append("</table>").ToString();
        }

        public string SerializeToJson()
        {
            return new JavaScriptSerializer().Serialize(this);
        }

        public static ShoppingCart DeserializeFromJson(string json)
        {
            if (string.IsNullOrEmpty(json))
            {
                return new ShoppingCart();
            }
            return new JavaScriptSerializer().Deserialize<ShoppingCart>(json) ?? new ShoppingCart();
        }

        public string SerializeToXml()
        {
            using (var writer = new StringWriter())
            {
                new XmlSerializer(typeof(ShoppingCart)).Serialize(writer, this);
                return writer.ToString();
            }
        }

        public static ShoppingCart DeserializeFromXml(string xml)
        {
            using (var reader = new StringReader(xml))
            {
                return (ShoppingCart)new XmlSerializer(typeof(ShoppingCart)).Deserialize(reader);
            }
        }
    }
}
