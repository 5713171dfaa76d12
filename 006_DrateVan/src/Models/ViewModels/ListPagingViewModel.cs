/*
 * Base for paged list view models: it keeps the page count, the current page and the page size,
 * and builds the page-size choices for a drop-down. Subclasses add the list itself.
 */
using Resources;
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;

namespace DrateVan.Models.ViewModels
{
    /// <summary>
    /// Pagination ViewModel
    /// </summary>
    public abstract class ListPagingViewModel
    {
        /// <summary>
        /// Number of fetched pages from the server.
        /// </summary>
        public int NumPages { get; set; }

        public int CurrentPage { get; set; }

        /// <summary>
        /// Protected field keeping the page size value (10 by default)
        /// </summary>
        protected int _reportItemsPerPage = 10;

        /// <summary>
        /// The setter takes any value; nothing limits it to the offered choices.
        /// </summary>
        public int ReportItemsPerPage
        {
            get { return this._reportItemsPerPage; }
            set { this._reportItemsPerPage = value; }
        }

        public List<SelectListItem> NumPagesOptions
        {
            get
            {
                // The list is rebuilt on each read. The last choice shows the localized "all" text
                // but posts 10000, so lists longer than 10000 rows still span pages.
                List<SelectListItem> items = new List<SelectListItem>()
                {
                    new SelectListItem {Value = "10", Text = "10"},
                    new SelectListItem {Value = "20", Text = "20"},
                    new SelectListItem {Value = "30", Text = "30"},
                    new SelectListItem {Value = "40", Text = "40"},
                    new SelectListItem {Value = "50", Text = "50"},
                    new SelectListItem {Value = "100", Text = "100"},
                    new SelectListItem {Value = "10000", Text = Dictionary.strAll}
                };
                return items;
            }
        }
    }
}
