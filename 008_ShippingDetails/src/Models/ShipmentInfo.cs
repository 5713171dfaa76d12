namespace ShippingDetails.Models
{
    /// <summary>
    /// Class that holds data about shipment info, like
    /// brought to office, to be called by address, palletization etc.
    /// </summary>
    public class ShipmentInfo
    {
        /// <summary>
        /// Gets or sets whether the current package is brought to the offices
        /// </summary>
        public bool BroughtToOffice { get; set; }

        /// <summary>
        /// Gets or sets whether the current package needs to be called by address
        /// </summary>
        public bool ToBeCalled { get; set; }

        /// <summary>
        /// Gets or sets whether the current package is palletized
        /// </summary>
        public bool Palletized { get; set; }

        /// <summary>
        /// Gets or sets the type of payer
        /// </summary>
        public int PayerType { get; set; }
    }
}
