using System;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

namespace DrateVan.Infrastructure
{
    /// <summary>
    /// Encodings of the payment data (ePay's base64 form data and its HMAC checksum) and plain
    /// text from HTML.
    /// </summary>
    public class EncodingTools
    {
        private static readonly Regex htmlTag = new Regex("<[^>]*>", RegexOptions.Compiled);

        public string Base64Encode(string data)
        {
            return Convert.ToBase64String(Encoding.UTF8.GetBytes(data));
        }

        public string Base64Decode(string data)
        {
            return Encoding.UTF8.GetString(Convert.FromBase64String(data));
        }

        /// <summary>The keyed hash of the data as upper-case hex, e.g. HMAC-SHA1 for ePay.</summary>
        public string hmac(cryptoAlgorithm algorithm, string data, string key)
        {
            var keyBytes = Encoding.UTF8.GetBytes(key ?? "");
            using (HMAC mac = algorithm == cryptoAlgorithm.MD5 ? (HMAC)new HMACMD5(keyBytes) : new HMACSHA1(keyBytes))
            {
                var hash = mac.ComputeHash(Encoding.UTF8.GetBytes(data ?? ""));
                var hex = new StringBuilder(hash.Length * 2);
                foreach (var b in hash)
                {
                    hex.Append(b.ToString("X2"));
                }
                return hex.ToString();
            }
        }

        /// <summary>The text without its tags; null gives an empty text.</summary>
        public static string StripHtmlTags(string html)
        {
            return html == null ? string.Empty : htmlTag.Replace(html, string.Empty);
        }
    }

    public static class HtmlTextExtensions
    {
        public static string StripHtmlTags(this string html)
        {
            return EncodingTools.StripHtmlTags(html);
        }
    }
}
