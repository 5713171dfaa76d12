/*
 * Plain carrier for application and database connection details shown as text.
 */
namespace DrateVan.Models.ViewModels
{
    public class AppSettingsViewModel
    {
        public string DataSource { get; set; }
        public string BuildDate { get; set; }
        public string DatabaseUser { get; set; }
        public string AppVersion { get; set; }
        public string InitialCatalog { get; set; }
    }  
}
