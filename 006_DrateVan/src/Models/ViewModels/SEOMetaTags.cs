/*
 * SEO meta values for a page: title, keywords and description.
 */
using System;
using System.Web;

namespace DrateVan.Models.ViewModels
{
    public class SEOMetaTags
    {
        public String Title { get; set; }
        public String Keywords { get; set; }
        public String Description { get; set; }
    }
}
