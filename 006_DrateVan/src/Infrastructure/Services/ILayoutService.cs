using DrateVan.Models.ViewModels;

namespace DrateVan.Infrastructure.Services
{
    using Telbebex.Common;

	/// <summary>
	/// Сервис работы с Макетом
    /// </summary>
    public interface ILayoutService
    {
        /// <summary>
        /// Возвращает макет для страницы с указанным идентификатором.
        /// </summary>
        /// <param name="pageID">Идентификатор страницы</param>
        /// <returns>View model макета страницы</returns>
        PageViewModel GetLayout(int pageID);

        /// <summary>
        /// Сохраняет макет для страницы с указанным идентификатором.
        /// </summary>
        /// <param name="json">Макет страницы</param>
        /// <param name="pageID">Идентификатор страницы</param>
        /// <returns>Сохранение макета страницы прошло успешно?</returns>
        bool SaveLayout(string json, int pageID);
    }
}
