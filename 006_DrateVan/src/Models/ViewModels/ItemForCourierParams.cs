namespace DrateVan.Models.ViewModels
{
    /// <summary>
    /// Shipping flags and size values for one item, used when working out courier parameters.
    /// </summary>
    public class ItemForCourierParams
    {
        ///<summary>
        /// Gets or sets the bool value that indicates whether item is 
        /// isDeleverable or not.
        /// </summary>
        public bool IsDeliverable { get; set; }

        ///<summary>
        /// Gets or sets the bool value that indicates whether item is fragile or not.
        /// </summary>
        public bool IsFragile { get; set; }

        /// <summary>
        /// Plain doubles with no units or range checks.
        /// </summary>
        public double Weight { get; set; }

        public double Width { get; set; }

        public double Height { get; set; }

        public double Depth { get; set; }
    }
}
