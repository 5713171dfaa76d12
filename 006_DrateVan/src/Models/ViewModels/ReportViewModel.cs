/*
 * Paged sales report data for the admin area. It holds the report rows, filter dropdown lists and
 * whether a courier is activated. The constructor reads the courier setting and the page size from
 * configuration once, so later changes to either do not reach an instance that already exists.
 */
namespace DrateVan.Models.ViewModels
{
    using System.Configuration;
    using System.Collections.Generic;
    using System.Web.Mvc;

    using DrateVan.Infrastructure;
    using DrateVan.Models.Couriers;
    using DrateVan.Models.Orders;
    using DrateVan.Models.Payments;
    using Resources;
    using Models;

    /// <summary>
    /// Reports ViewModel for AdminController
    /// </summary>
    public class ReportViewModel : ListPagingViewModel
    {
        private bool _hasActivatedCourier;
        private List<ReportItemViewModel> _report;
        
        public ReportViewModel()
        {
            // The courier flag is captured here only; HasActivatedCourier returns this snapshot.
            this._hasActivatedCourier = CouriersSettings.GetInstance().sp_Activated;
            // Starts empty so Report is non-null until a caller assigns rows.
            this._report = new List<ReportItemViewModel>();
            // A missing or non-numeric setting keeps the default page size.
            int reportItemsPerPage;
            if (int.TryParse(ConfigurationManager.AppSettings["ReportItemsPerPage"], out reportItemsPerPage))
            {
                // Overrides the page size field inherited from ListPagingViewModel with the parsed
                // value.
                this._reportItemsPerPage = reportItemsPerPage;
            }
        }

        public List<ReportItemViewModel> Report
        {
            get { return this._report; }
            // The setter replaces the whole list, and it accepts null.
            set { this._report = value; }
        }

        public bool HasActivatedCourier
        {
            get { return this._hasActivatedCourier; }
        }

        public List<SelectListItem> OrderStatuses { get; set; }
        public List<SelectListItem> PaymentTypes { get; set; }
        public List<SelectListItem> PaymentStatuses { get; set; }
        public List<SelectListItem> DeliveryMethods { get; set; }
    }
}
