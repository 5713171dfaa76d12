/*
 * Pairs a menu label with the HTML of its page, nothing more.
 */
using System;

namespace DrateVan.Models.Import
{
    public class OldWebPage
    {
        public String MenuText { get; set; }
        public String PageHtml { get; set; }
    }
}
