namespace DrateVan.Models.ViewModels
{
    /// <summary>
    /// Class which categorizes page widgets.
    /// </summary>
    public class WidgetViewModel
    {
        /// <summary>
        /// Page ID
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// Name of the page
        /// </summary>
        public string name { get; set; }

        /// <summary>
        /// Position of the widget i.e top, left, rigth
        /// </summary>
        public string position { get; set; }

        /// <summary>
        /// Size of the widget.
        /// </summary>
        public string size { get; set; }

        /// <summary>
        /// Style specification
        /// </summary>
        public string style { get; set; }

        /// <summary>
        /// Template path (relative) where the widget will be rendered.
        /// </summary>
        public string template { get; set; }
        
        /// <summary>
        /// Template of the widget if any.
        /// </summary>
        public string uiTemplate { get; set; }

        /// <summary>
        /// Controller which will be used for loading data for the widget if any.
        /// </summary>
        public string controller { get; set; }
        
        /// <summary>
        /// Action which will be used for loading data for the widget if any.
        /// </summary>
        public string action { get; set; }
        
        /// <summary>
        /// Parameters for the widget if any.
        /// </summary>
        public string @params { get; set; }
    }
}
