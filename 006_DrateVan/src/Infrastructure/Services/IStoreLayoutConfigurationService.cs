using DrateVan.Models.Layout;

namespace DrateVan.Infrastructure.Services
{
    using System;
    using System.Collections.Generic;

	/// <summary>
	/// Сервис за работа с конфигурациите на разположение от магазина
    /// </summary>
    public interface IStoreLayoutConfigurationService
    {
        /// <summary>
        /// Stored layout configurations.
        /// </summary>
        List<StoreLayoutConfiguration> StoredConfigurations();

        /// <summary>
        /// Earlier saved versions of configurations.
        /// </summary>
        List<StoreLayoutConfiguration> BackupVersions();

        /// <summary>
        /// Добавя нова конфигурация с име "name", ако не съществува конфигурация с такова име.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <returns>true, ако конфигурацията е добавена успешно</returns>
        bool AddConfiguration(string name);

        /// <summary>
        /// Добавя нова конфигурация с име "name", ако не съществува конфигурация с такова име.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <param name="configuration">Конфигурацията</param>
        /// <returns>true, ако конфигурацията е добавена успешно</returns>
        bool AddConfiguration(string name, string configuration);

        /// <summary>
        /// Проверява дали конфигурация с име "name" съществува.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <returns>true, ако конфигурацията съществува</returns>
        bool ConfigurationExists(string name);

        /// <summary>
        /// Генерира масив от имената на съществуващите конфигурации.
        /// </summary>
        /// <returns>Масив с името на съществуващите конфигурации.</returns>
        string[] GetConfigurationNames();

        /// <summary>
        /// Versions stored under one configuration name.
        /// </summary>
        string[] GetConfigurationVersions(string name);

        /// <summary>
        /// Генерира име на активната конфигурация.
        /// </summary>
        /// <returns>Името на активната конфигурация</returns>
        string GetActiveConfiguration();

        /// <summary>
        /// Генерира конфигурация по дадено име.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <returns>Конфигурацията с дадено име</returns>
        string GetConfiguration(string name);

        /// <summary>
        /// Looks up by version text rather than by name.
        /// </summary>
        string GetConfigurationByVersion(string version);
        /// <summary>
        /// Променя конфигурацията на активна по даден name.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        void SetActiveConfiguration(string name);

        /// <summary>
        /// Запис на конфигурация по име, заменяйки старите стойности.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <param name="configuration">Конфигурацията</param>
        void SaveConfiguration(string name, string configuration);

        /// <summary>
        /// Запис на конфигурация по име, заменяйки старите стойности. Променя конфигурацията на активна.
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        void SaveActiveConfiguration(string name);

        /// <summary>
        /// Премахва конфигурацията по име
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <returns>true при успешно изтриване</returns>
        bool DeleteConfiguration(string name);

        /// <summary>
        /// Копира конфигурацията по име
        /// </summary>
        /// <param name="name">Името на конфигурацията</param>
        /// <param name="copyName">Името на копията</param>
        /// <returns>true при успешно копиране</returns>
        bool CopyConfiguration(string name, string copyName);

        /// <summary>
        /// A version is identified by a DateTime, as GetActiveConfigurationVersion returns.
        /// </summary>
        void ChangeVersion(DateTime version);

        /// <summary>
        /// Version of the active configuration, matching the value ChangeVersion takes.
        /// </summary>
        DateTime GetActiveConfigurationVersion();
    }
}
