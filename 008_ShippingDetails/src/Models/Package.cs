namespace ShippingDetails.Models
{
    /// <summary>
    /// Class that holds data about the shipping's package.
    /// Contains information about movement (weight) and
    /// dimensions (in more than 1 nuance).
    /// </summary>
    public class Package
    {
        /// <summary>
        /// Creates an instance of the Package class with initialized
        /// Dimensions
        /// </summary>
        public Package()
        {
            // Dimensions is created up front, so reading Package.Dimensions on a new package never
            // returns null and its width, height and depth start at zero.
            _dimensions = new Dimensions();
        }

        /// <summary>
        /// This null is replaced by the constructor. It can only be null again when a caller
        /// assigns null through the setter.
        /// </summary>
        private Dimensions _dimensions = null;

        /// <summary>
        /// Gets or sets the dimensions of the package
        /// </summary>
        public Dimensions Dimensions
        {
            get
            {
                return _dimensions;
            }
            set
            {
                // No null check is made here, and the assigned instance is stored as given, so
                // later edits to it change this package.
                _dimensions = value;
            }
        }

        /// <summary>
        /// Gets or sets the weight of the package (usually in kg)
        /// </summary>
        public double Weight { get; set; }

        /// <summary>
        /// Gets or sets the original currency to be used when compiling Bol
        /// </summary>
        public string Currency{ get; set; }

        /// <summary>
        /// Gets or sets whether the current package is fragile
        /// </summary>
        public bool IsFragile { get; set; }
    }
}
