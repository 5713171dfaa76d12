namespace ShippingDetails.Models
{
    /// <summary>
    /// Class that holds information about the dimensions in each level of depth (not mutualy exclusive)
    ///  of the shipping
    /// </summary>
    public class Dimensions
    {
        /// <summary>
        /// The width of the shipping (usually in cm)
        /// </summary>
        public double Width { get; set; }

        /// <summary>
        /// The height of the shipping (usually in cm)
        /// </summary>
        public double Height { get; set; }

        /// <summary>
        /// The depth of the shipping (usually in cm)
        /// </summary>
        public double Depth { get; set; }
    }
}
