namespace DrateVan.Infrastructure.Services
{
	using System.Web;

	using Telbebex.Common;

	using DrateVan.Infrastructure.Repositories;
	using DrateVan.Models.ViewModels;
	using DrateVan.Models.WarehousePro;
	using Resources;

	using WebMatrix.WebData;


	/// <summary>
    /// Сервис за работа с логове от магазина
    /// </summary>
    public interface IReportsService
    {
        /// <summary>
        /// Записва действията от страна на посетител сайта
        /// </summary>
        void TrackItem(int itemID);
    }   
}
