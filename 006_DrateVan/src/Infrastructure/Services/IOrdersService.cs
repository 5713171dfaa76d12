namespace DrateVan.Infrastructure.Services
{
    using System.Collections.Generic;
    using DrateVan.Models;
    using DrateVan.Models.Orders;
    using DrateVan.Models.Common;
    using WebMatrix.WebData;
    using Infrastructure.Repositories;
    using DrateVan.Models.ViewModels;
    using DrateVan.Models.Payments;
    using System.Web;
    using DrateVan.Models.Shopping_Cart;

    /// <summary>
	/// Сервис за работа с кошничка и поръчки
    /// </summary>
    public interface IOrdersService
    {
        /// <summary>
        /// ИД на поръчка от Потока на ПОРЪЧКИ.
        /// <para>Дадено свойство е зависимо от предварително извиквана операция <see cref="SaveOrder(int, StorePaymentDetails, DeliveryDetails, bool, ShoppingCart)"/></para>
        /// </summary>
        int OrderID { get; set; }

        /// <summary>
        /// Sets OrderID as a side effect, so read OrderID only after this call.
        /// </summary>
        OperationStatus SaveOrder(int userID, StorePaymentDetails paymentDetails, DeliveryDetails deliveryDetails, bool includeShippingPriceInTotal, ShoppingCart cart);

        /// <summary>
        /// Changes the status of a standard order.
        /// </summary>
        void ChangeOrderStatus(int orderId, OrderStatus status);

        bool UpdateOrder(ReportViewModel model);
        /// <summary>
        /// Променя статуса на бърза поръчка.
        /// </summary>
        /// <param name="orderId"> Уникално ИД на бърза поръчка.</param>
        /// <param name="status"> Статус на поръчката. (0-Не обработена, 1-Обработена, 2-В процес.) </param>
        void ChangeQuickOrderStatus(int orderId, byte status);

        /// <summary>
        /// Save quick order in store db.
        /// </summary>
        /// <param name="order"> Quick order model;</param>
        /// <param name="cart"> Current cart;</param>
        /// <returns> Operation status. </returns>
        OperationStatus SaveQuickOrder(QuickOrderViewModel order, ShoppingCart cart);

        /// <summary>
        /// Deletes a standard order; quick orders use DeleteQuickOrder.
        /// </summary>
        bool DeleteOrder(int orderID);

        bool DeleteQuickOrder(int id);

        ReportViewModel GetReportItemViewModel(int orderID);

        /// <summary>
        /// Paging: take is the page size and skip the number of orders passed over.
        /// </summary>
        ReportViewModel GetStandardOrdersReport(int take, int skip);

        List<ReportItemViewModel> GetUserOrdersReport(int userID);
        /// <summary>
        /// Same take/skip paging as the standard orders report.
        /// </summary>
        QuickOrdersListViewModel GetQuickOrdersReport(int take, int skip);
        /// <summary>
        /// Orders of the logged-in user.
        /// </summary>
        List<StoreOrder> GetCurrentUserOrdersReport();
    }
}
