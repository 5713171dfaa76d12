/*
 * Entity read from the Goods table describing one stock item, with its codes, names, units, tax
 * group, group and ten output price columns. Unmapped members add display data: PriceGroup chooses
 * which price column PriceOut returns. The currency variants divide a price by the exchange rate
 * held in WarehouseProConfiguration, rounded to two decimals, while Currency and CurrencyID come
 * from the store configuration. Gallery, stock quantity, VAT and links are set by callers and
 * never stored.
 */
using System;
using static Telbebex.Common.CommonModule;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel.DataAnnotations.Schema;
using DrateVan.Models.Configuration;
using DrateVan.Infrastructure;

namespace DrateVan.Models.WarehousePro
{
    [Table("Goods")]
    public class StoreItem
    {
        /// <summary>
        /// Named ID, so Entity Framework's convention makes it the key even without a Key
        /// attribute.
        /// </summary>
        public int ID
        {
            get;
            set;
        }

        public string Code
        {
            get;
            set;
        }

        public string BarCode1
        {
            get;
            set;
        }

        public string Catalog1
        {
            get;
            set;
        }

        public string Catalog2
        {
            get;
            set;
        }

        public string Catalog3
        {
            get;
            set;
        }

        public string Name
        {
            get;
            set;
        }

        public string Name2
        {
            get;
            set;
        }

        public string Measure1
        {
            get;
            set;
        }

        public string Measure2
        {
            get;
            set;
        }

        public double Ratio
        {
            get;
            set;
        }

        public string Description
        {
            get;
            set;
        }

        public int Type
        {
            get;
            set;
        }

        public int IsRecipe
        {
            get;
            set;
        }

        public int TaxGroup
        {
            get;
            set;
        }

        public int GroupID
        {
            get;
            set;
        }

        public int Deleted
        {
            get;
            set;
        }

        public double PriceIn
        {
            get;
            set;
        }

        public double PriceOut1
        {
            get;
            set;
        }
        public double PriceOut2
        {
            get;
            set;
        }
        public double PriceOut3
        {
            get;
            set;
        }
        public double PriceOut4
        {
            get;
            set;
        }
        public double PriceOut5
        {
            get;
            set;
        }
        public double PriceOut6
        {
            get;
            set;
        }
        public double PriceOut7
        {
            get;
            set;
        }
        public double PriceOut8
        {
            get;
            set;
        }
        public double PriceOut9
        {
            get;
            set;
        }
        public double PriceOut10
        {
            get;
            set;
        }

        [NotMapped]
        public string DescriptionUI
        {
            get;
            set;
        }

        /// <summary>
        /// Defaults to PriceOut2, so an item whose group is never set shows PriceOut2 as its price.
        /// </summary>
        private GoodPriceGroup _priceGroup = GoodPriceGroup.PriceOut2;

        [NotMapped]
        public GoodPriceGroup PriceGroup
        {
            get
            {
                return _priceGroup;
            }
            set
            {
                _priceGroup = value;
            }
        }

        /// <summary>
        /// Picks the column matching _priceGroup; any enum value not listed also falls back to
        /// PriceOut2.
        /// </summary>
        [NotMapped]
        public double PriceOut
        {
            get
            {
                switch (_priceGroup)
                {
                    case GoodPriceGroup.PriceOut1: return PriceOut1;
                    case GoodPriceGroup.PriceOut2: return PriceOut2;
                    case GoodPriceGroup.PriceOut3: return PriceOut3;
                    case GoodPriceGroup.PriceOut4: return PriceOut4;
                    case GoodPriceGroup.PriceOut5: return PriceOut5;
                    case GoodPriceGroup.PriceOut6: return PriceOut6;
                    case GoodPriceGroup.PriceOut7: return PriceOut7;
                    case GoodPriceGroup.PriceOut8: return PriceOut8;
                    case GoodPriceGroup.PriceOut9: return PriceOut9;
                    case GoodPriceGroup.PriceOut10: return PriceOut10;
                    default: return PriceOut2;
                }
            }
        }

        /// <summary>
        /// The rate is rounded to two places before dividing: with PriceOut 24.60 and a rate of
        /// 1.234, the divisor is 1.23 and the result 20.0. A rate under 0.005, including 0 before
        /// WarehouseProConfiguration.Init runs, rounds to 0, and floating division then gives
        /// infinity or NaN.
        /// </summary>
        [NotMapped]
        public double PriceOutCurrency
        {
            get
            {
                return PriceOut / Math.Round(WarehouseProConfiguration.ExchangeRate, 2);
            }
        }

        /// <summary>
        /// PriceOut10 doubles as the old price, so when PriceGroup is PriceOut10 the current and
        /// old prices are equal.
        /// </summary>
        [NotMapped]
        public double PriceOutOld
        {
            get
            {
                return PriceOut10;
            }
        }

        [NotMapped]
        public double PriceOutOldInCurrency
        {
            get
            {
                return PriceOutOld / Math.Round(WarehouseProConfiguration.ExchangeRate, 2);
            }
        }

        [NotMapped]
        public double PriceInCurrency
        {
            get
            {
                return PriceIn / Math.Round(WarehouseProConfiguration.ExchangeRate, 2);
            }
        }

        [NotMapped]
        public List<ItemGalleryImage> Gallery
        {
            get;
            set;
        }

        [NotMapped]
        public string QRCodeLink
        {
            get;
            set;
        }

        [NotMapped]
        public double Vat
        {
            get;
            set;
        }

        [NotMapped]
        public double StoreQtty
        {
            get;
            set;
        }

        /// <summary>
        /// Read afresh from the store configuration on every access, so all items report the same
        /// default currency.
        /// </summary>
        [NotMapped]
        public string Currency
        {
            get
            {
                return StoreConfiguration.Configuration.DefaultCurrency;
            }
        }

        [NotMapped]
        public int CurrencyID
        {
            get
            {
                return StoreConfiguration.Configuration.DefaultCurrencyID;
            }
        }

        [NotMapped]
        public string SeoLink
        {
            get;
            set;
        }


        /// <summary>
        /// Generates keywords from description (or from name) if description is empty.
        /// </summary>
        private string GenerateKeywords()
        {
            string str;
            // Description is stripped of HTML tags before keyword generation. Only a null or empty
            // Description switches to Name, so a whitespace-only one is still used.
            if(!String.IsNullOrEmpty(Description))
            {
                str = EncodingTools.StripHtmlTags(Description);
            }
            else
            {
                str = Name;
            }

            return SeoBuilder.GenerateKeywords(str);
        }

        /// <summary>
        /// Warehouse Pro items quantity in Store.
        /// </summary>
        public StoreItem AddQtty(float qtty)
        {
            // Replaces any earlier quantity instead of adding to it, widening the float to double,
            // and returns the same instance so the call can be chained.
            this.StoreQtty = qtty;

            return this;
        }
    }
}
