using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Text.RegularExpressions;
using System.Globalization;

namespace DrateVan.Infrastructure.Services
{
    public class CurrencyService
    {
        public double GetCurrencyRate(string sourceCurrencyCode, string targetCurrencyCode)
        {
            if (sourceCurrencyCode.ToUpper() == targetCurrencyCode.ToUpper())
                return 1;

            double rate = 0.0d;

            // building web fetch object
            WebFetch fetch = new WebFetch(); 

            // building the URL to request from
            string url = string.Format("http://www.google.com/finance/converter?a=1&from={0}&to={1}",
                sourceCurrencyCode.ToUpper(),
                targetCurrencyCode.ToUpper());

            // requesting the result from the URL
            string result = fetch.GetContent(url);

            // replacing unwanted characters with " "
            result = result.Replace("<", " ");
            result = result.Replace(">", " ");
            result = result.Replace("/", " ");

            // building the regular expression to filter out the Exchange-rate
            string resultValue = string.Empty;
            Regex r = new Regex(@"[0-9]{1,10}\.{1}[0-9]{3,10}");

            // check the Result string if it contains the exchange-rate value
            if (r.IsMatch(result))
            {
                // set the Result value to be the first Exchange-rate match
                resultValue = r.Matches(result)[0].Value;
            }

            double.TryParse(resultValue, NumberStyles.Float, CultureInfo.InvariantCulture, out rate);

            return rate;
        }
    }
}
