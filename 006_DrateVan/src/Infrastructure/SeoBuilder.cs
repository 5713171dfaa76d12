using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace DrateVan.Infrastructure
{
    /// <summary>
    /// The SEO texts of groups and items: the link text that the "{seoLink}" and "_/{seoLink}"
    /// routes look up, and the meta keywords; both pass the store's SEO validators.
    /// </summary>
    public static class SeoBuilder
    {
        private const int MaxKeywords = 80;
        private static readonly Regex notLinkChars = new Regex("[^a-zA-Zа-яА-Я0-9]+");

        /// <summary>"Red Wine 0,75 l" gives "red-wine-0-75-l".</summary>
        public static string EncodeSeoLink(string title)
        {
            if (string.IsNullOrEmpty(title))
            {
                return string.Empty;
            }
            return notLinkChars.Replace(title.Trim().ToLowerInvariant(), "-").Trim('-');
        }

        /// <summary>
        /// The distinct words of the text longer than two letters, lower case, comma-separated, at
        /// most 80 (more are not read by browsers).
        /// </summary>
        public static string GenerateKeywords(string text)
        {
            if (string.IsNullOrEmpty(text))
            {
                return string.Empty;
            }
            var keywords = new List<string>();
            foreach (var word in notLinkChars.Split(text.ToLowerInvariant()))
            {
                if (word.Length > 2 && !keywords.Contains(word))
                {
                    keywords.Add(word);
                    if (keywords.Count == MaxKeywords)
                    {
                        break;
                    }
                }
            }
            return string.Join(",", keywords);
        }
    }
}
