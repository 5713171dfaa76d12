using System.Collections.Generic;
using System.Data.SqlClient;
using System.Web.Security;
using Telbebex.Common;
using DrateVan.Models;
using DrateVan.Models.Common;
using WebMatrix.WebData;

namespace DrateVan.Infrastructure.Services
{
    using System.Net.Mail;


    using Models.WarehousePro;

	/// <summary>
	/// Сервис авторизации пользователей
    /// </summary>
    public interface IAccountsService
    {
        /// <summary>
        /// Settable, so implementations hold per-request state here; callers should not assume it
        /// tracks the auth cookie by itself.
        /// </summary>
        bool IsAuthenticated { get; set; }

        /// <summary>
        /// Settable current user ID; it is only meaningful while IsAuthenticated is true.
        /// </summary>
        int CurrentUserId { get; set; }

        /// <summary>
        /// Read-only list of user profiles.
        /// </summary>
        List<UserProfile> UserProfiles { get; }

        /// <summary>
        /// Определяет ценовую группу авторизованного пользователя.
        /// </summary>
        /// <returns>Возвращает ценовую группу пользователя.</returns>
        CommonModule.GoodPriceGroup GetPriceGroup();

        /// <summary>
        /// Возвращает символьное имя пользователя (значение поля в веб базе - username) из аргумента - email.
        /// </summary>
        /// <param name="email">Электронная почта пользователя.</param>
        /// <returns>Возвращает символьное имя пользователя (значение поля в веб базе - username).</returns>
        string GetUserNameByEmail(string email);

        /// <summary>
        /// Проверяет личный профиль пользователя.
        /// </summary>
        /// <param name="profile">Личный профиль пользователя.</param>
        /// <returns>Результат операции проверки.</returns>
        OperationStatus ValidateProfile(UserProfile profile);

        /// <summary>
        /// Проверяет по логину(UserName) авторизированного пользователя на регистрацию со статусом Deleted.
        /// </summary>
        /// <param name="userName">Символьное имя пользователя.</param>
        bool IsDeleted(string userName);

        /// <summary>
        /// Удаление учетной записи авторизированного пользователя (UserID) из всех таблиц веб и аналитической(ISQL) баз.
        /// </summary>
        /// <param name="userID">Уникальное ID значение в таблице FUsers (базе ISQL).</param>
        /// <returns>Возвращает ответ об успешной отработке - true или false.</returns>
        bool RemoveAccount(int userID);

        /// <summary>
        /// Возвращает личный профиль для клиента.
        /// </summary>
        /// <param name="userID">Уникальное значение поля UserID в таблице WebUsers.</param>
        /// <returns>Найденный личный кабинет пользователя.</returns>
        UserProfile GetUserProfileByID(int userID);

        /// <summary>
        /// Сохранение регистрационных данных для публичных страниц.
        /// </summary>
        /// <param name="profile">Модель с регистрационными данными.</param>
        /// <returns>Результат сохранения профиля.</returns>
        bool SaveProfile(UserProfile profile);
        
        /// <summary>
        /// Авторизация на закрытой (административной) части - таблицы FUSERS - ISQL, а также WebUsers - веб база.
        /// </summary>
        /// <param name="model">Бизнес модел я с данными, которые будут использованы для входа, то есть авторизации.</param>
        /// <returns>Результат операции авторизации.</returns>
        OperationStatus LoginAdmin(LoginModel model);

        /// <summary>
        /// Авторизация на общей (публичной) части магазина - таблица Partners (ISQL), а также UserProfiles - веб база.
        /// </summary>
        /// <param name="model">Бизнес модел я с данными, которые будут использованы для входа, то есть авторизации.</param>
        /// <returns>Результат операции авторизации.</returns>
        OperationStatus LoginPublic(LoginModel model);

        /// <summary>
        /// Выход из системы на публичной и закрытой части магазина.
        /// </summary>
        void LogOut();

        /// <summary>
        /// Регистрирует или заменяет учетную запись клиента в закрытой (административной) части магазина (WebUsers - веб база).
        /// </summary>
        /// <param name="model">Бизнес модель с учетными данными для сохранения в таблице WebUsers - веб база.</param>
        /// <returns>Результат успешности записи новой учетной записи.</returns>
        OperationStatus RegisterAdmin(UserProfile model);

        /// <summary>
        /// Public registration returns RegisterOperationStatus rather than OperationStatus, unlike
        /// RegisterAdmin.
        /// </summary>
        RegisterOperationStatus RegisterPublic(UserProfile model);

        /// <summary>
        /// Password change for administrative accounts; the public variant is separate because the
        /// two sides use different user tables.
        /// </summary>
        OperationStatus ChangePasswordAdmin(ChangePasswordModel model);

        OperationStatus ChangePasswordPublic(ChangePasswordModel model);

        /// <summary>
        /// Name of the logged-in user.
        /// </summary>
        string LoggedUserName();

        /// <summary>
        /// Password reset for public accounts, looked up by email.
        /// </summary>
        OperationStatus ResetPasswordPublic(string email);

        /// <summary>
        /// Редактирует профиля в таблицы Partners (ISQL).
        /// </summary>
        /// <param name="model">Модель EditProfileModel с редактируемыми параметрами.</param>
        OperationStatus EditProfilePublic(EditProfileModel model);
    }
}
