using System.Globalization;
using System.Threading;
using static Telbebex.Common.CommonModule;

namespace DrateVan.Infrastructure
{
    /// <summary>
    /// Sets the culture of the running thread from the warehouse program's language number
    /// (App.config "Language"), so that Resources.Dictionary and number formats follow it.
    /// </summary>
    public class Localization
    {
        /// <summary>Unknown numbers give English.</summary>
        public static string GetCultureName(int languageID)
        {
            switch ((TLanguage)(byte)languageID)
            {
                case TLanguage.Bulgarian:
                    return "bg-BG";
                case TLanguage.Russian:
                    return "ru-RU";
                default:
                    return "en-US";
            }
        }

        public void SetCulture(int languageID)
        {
            var culture = CultureInfo.CreateSpecificCulture(GetCultureName(languageID));
            Thread.CurrentThread.CurrentCulture = culture;
            Thread.CurrentThread.CurrentUICulture = culture;
        }
    }
}
