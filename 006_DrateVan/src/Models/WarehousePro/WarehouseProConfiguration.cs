/*
 * Holds warehouse settings in static fields shared by the whole process, filled once by Init from
 * configuration rows whose UserID is -1 and from the default currency's exchange rate. StoreItem
 * reads ExchangeRate for its currency prices, so Init must run first. Init in turn needs the store
 * configuration already loaded, since it takes the default currency ID from there. Until Init
 * runs, the rate is 0, both flags are false and the price format is 0.00.
 */
using DrateVan.Models.DBContext;
using System.Linq;
using System;
using System.Text;
namespace DrateVan.Models.WarehousePro
{
    public static class WarehouseProConfiguration
    {
        private const string defaultPriceFormat = "0.00";

        private static double _exchangeRate;
        private static bool _isVatIncluded;
        private static bool _isInLotMode;
        private static int _priceFormatIndex = 2;
        private static int _priceIndexFormattingAsString = 2;

        public static void Init(ECommerceProDataContext dbContext)
        {
            var entities = dbContext.Database.SqlQuery<WarehouseProConfigurationEntity>("SELECT * FROM [Configuration] where UserID = -1");

            var entity = entities.FirstOrDefault();
            var defaultCurrencyID = Configuration.StoreConfiguration.Configuration.DefaultCurrencyID;

            _exchangeRate = dbContext.StoreCurrencies.FirstOrDefault(x => x.ID == defaultCurrencyID).ExchangeRate;

            var priceWithVatEntity = entities.FirstOrDefault(x => x.Key == "configkey20");

            // A missing configkey20 row or a value of 0 leaves VAT excluded; any other integer
            // includes it.
            _isVatIncluded = (priceWithVatEntity == null || Convert.ToInt32(priceWithVatEntity.Value) == 0) ? false : true;

            var priceLotModeEntity = entities.FirstOrDefault(x => x.Key == "configkey23");

            // Lot mode needs a value above 1; a missing row, 0 or 1 all leave it off.
            _isInLotMode = (priceLotModeEntity == null || Convert.ToSByte(priceLotModeEntity.Value) <= 1) ? false : true;

            var priceFormatEntity = entities.FirstOrDefault(x => x.Key == "configkey15");
            if (priceFormatEntity != null)
            {
                // A positive value v sets PriceFormat to v - 1 and the string format to v
                // decimals, so v = 3 gives PriceFormat 2 and the format 0.000. Zero or negative
                // values keep the defaults.
                var priceFormatIndex= Convert.ToInt16(priceFormatEntity.Value);
                if(priceFormatIndex > 0)
                {
                    _priceFormatIndex = priceFormatIndex - 1;
                    _priceIndexFormattingAsString  = priceFormatIndex;
                }
            }
        }

        public static double ExchangeRate
        {
            get
            {
                return _exchangeRate;
            }
            set
            {
                _exchangeRate = value;
            }
        }        

        public static bool IsVatIncluded
        {
            get
            {
                return _isVatIncluded;
            }
        }

        public static bool IsInLotMode
        {
            get
            {
                return _isInLotMode;
            }
        }

        public static int PriceFormat
        {
            get
            {
                return _priceFormatIndex;
            }
        }

        public static string PriceFormatAsString
        {
            get
            {
                if(_priceIndexFormattingAsString > 0)
                {
                    //If the format index is 1 we return a format without decimals
                    if(_priceIndexFormattingAsString == 1)
                    {
                        return "0";
                    }

                    //Otherwise we return format 
                    var sb = new StringBuilder("0.");

                    // Adds one zero per decimal place after the "0." prefix, so 4 yields 0.0000.
                    for(var i = 1; i <= _priceIndexFormattingAsString; i++)
                    {
                        sb.Append("0");
                    }

                    return sb.ToString();
                }

                return defaultPriceFormat;
            }
        }
    }
}
