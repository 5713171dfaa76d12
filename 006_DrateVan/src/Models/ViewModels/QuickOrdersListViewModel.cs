/*
 * Paged list of quick orders; Report starts empty, so it can be read before rows are added.
 */
using System.Collections.Generic;

namespace DrateVan.Models.ViewModels
{
    public class QuickOrdersListViewModel : ListPagingViewModel
    {
        public List<QuickOrderViewModel> Report { get; set; }

        public QuickOrdersListViewModel()
        {
            this.Report = new List<QuickOrderViewModel>();
        }
    }
}
