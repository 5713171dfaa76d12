using ShippingDetails.Infrastructure;

/// <summary>
/// Represent an adress to which the delivery is operated.
/// </summary>
namespace ShippingDetails.Models
{
    /// <summary>
    /// No setter checks or normalizes its input, so any agreement between fields, such as country
    /// and postcode, is left to the caller.
    /// </summary>
    public class Address
    {
        /// <summary>
        /// Both IDs are 0 when never assigned, so a 0 cannot be told apart from an unset site or
        /// delivery point.
        /// </summary>
        private int _siteId, _deliveryPointID;
        /// <summary>
        /// All text fields start as null and take any value, including empty strings. Street,
        /// block, entrance and apartment numbers are strings, so values with letters pass through
        /// unchanged.
        /// </summary>
        private string _country, _city, _streetName, _streetNo, _blockNo, _entranceNo, _apartmentNo, _note, _phoneNumber, _postCode;

        /// <summary>
        /// Gets or sets the Site ID.
        /// </summary>
        /// <value>
        /// The Site's ID.
        /// </value>
        public int SiteId { get { return _siteId; } set { _siteId = value; } }

        /// <summary>
        /// Gets or sets the country.
        /// </summary>
        /// <value>
        /// The country.
        /// </value>
        public string Country { get { return _country; } set { _country = value; } }

        /// <summary>
        /// Gets or sets the city.
        /// </summary>
        /// <value>
        /// The city.
        /// </value>
        public string City { get { return _city; } set { _city = value; } }

        /// <summary>
        /// Gets or sets the postCode.
        /// </summary>
        /// <value>
        /// The postCode.
        /// </value>
        public string PostCode { get { return _postCode; } set { _postCode = value; } }

        /// <summary>
        /// Gets or sets the name of the street.
        /// </summary>
        /// <value>
        /// The name of the street.
        /// </value>
        public string StreetName { get { return _streetName; } set { _streetName = value; } }
        
        /// <summary>
        /// Gets or sets the street no.
        /// </summary>
        /// <value>
        /// The street no.
        /// </value>
        public string StreetNo { get { return _streetNo; } set { _streetNo = value; } }

        /// <summary>
        /// Gets or sets the block no.
        /// </summary>
        /// <value>
        /// The block no.
        /// </value>
        public string BlockNo { get { return _blockNo; } set { _blockNo = value; } }

        /// <summary>
        /// Gets or sets the entrance no.
        /// </summary>
        /// <value>
        /// The entrance no.
        /// </value>
        public string EntranceNo { get { return _entranceNo; } set { _entranceNo = value; } }

        /// <summary>
        /// Gets or sets the appartament no.
        /// </summary>
        /// <value>
        /// The appartament no.
        /// </value>
        public string AppartamentNo { get { return _apartmentNo; } set { _apartmentNo = value; } }

        /// <summary>
        /// Gets or sets the note.
        /// </summary>
        /// <value>
        /// The note.
        /// </value>
        public string Note { get { return _note; } set { _note = value; } }

        /// <summary>
        /// Gets or sets the phone number.
        /// </summary>
        /// <value>
        /// The phone number.
        /// </value>
        public string PhoneNumber { get { return _phoneNumber; } set { _phoneNumber = value; } }

        /// <summary>
        /// Gets or sets the Delivery Point ID.
        /// </summary>
        /// <value>
        /// The Delivery Point's ID.
        /// </value>
        public int DeliveryPointID { get { return _deliveryPointID; } set { _deliveryPointID = value; } }
    }
}
namespace ShippingDetails.Infrastructure
{
    /// <summary>
    /// Operation status class, to notify operation status.
    /// </summary>
    public class OperationStatus
    {
        /// <summary>
        /// Message stays null until it is assigned, on success and on failure alike, so readers
        /// should not assume there is text.
        /// </summary>
        private string _message;
        /// <summary>
        /// _status starts as false, so a new OperationStatus reads as a failure until Status is set
        /// to true explicitly.
        /// </summary>
        private bool _status;

        /// <summary>
        /// Gets or sets the message.
        /// </summary>
        /// <value>
        /// The message.
        /// </value>
        public string Message { get { return _message; } set { _message = value; } }

        /// <summary>
        /// Gets or sets the status.
        /// </summary>
        /// <value>
        /// The status.
        /// </value>
        public bool Status { get { return _status; } set { _status = value; } }

    }
}
