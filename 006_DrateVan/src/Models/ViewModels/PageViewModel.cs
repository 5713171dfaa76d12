namespace DrateVan.Models.ViewModels
{
    using System.Collections.Generic;

    /// <summary>
    /// Page view model for multiview window view.
    /// </summary>
    public class PageViewModel
    {
        /// <summary>
        /// Page ID (Seq in ini).
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// Link for seo.
        /// </summary>
        public string seoLink { get; set; }

        /// <summary>
        /// Kendo - type of the window.
        /// </summary>
        public string style { get; set; }

        /// <summary>
        /// List of widgets in the page.
        /// </summary>
        public List<WidgetViewModel> widgets { get; set; }
    }
}
