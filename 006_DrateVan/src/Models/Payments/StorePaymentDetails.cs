/*
 * Entity for a payment attached to a store order, stored in StorePaymentDetails. It holds
 * processor and status codes, the raw processor response, the amount and currency, and the buyer
 * data needed for a proforma invoice, either as a company or as a person. Processor, status and
 * recipient type are small numeric codes, and unmapped or setter-less properties turn each into
 * display text on every read, using fixed processor names or localized resource strings. OrderID
 * and StoreOrder form one foreign-key pair linking the payment to its order.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;
using DrateVan.Models.Orders;
using Resources;

namespace DrateVan.Models.Payments
{
    [Table("StorePaymentDetails")]
    public class StorePaymentDetails
    {
        [Key, DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID
        {
            get;
            set;
        }

        public string PaymentProcessorResponseData
        {
            get;
            set;
        }

        public byte PaymentProcessor
        {
            get;
            set;
        }

        /// <summary>
        /// Three online processors are named by fixed strings and the three offline payment modes
        /// by localized text; any byte the switch doesn't list gives the not-defined text.
        /// </summary>
        [NotMapped]
        public string PaymentProcessorName
        {
            get
            {
                switch ((PaymentProcessor_)PaymentProcessor)
                {
                    case PaymentProcessor_.Epay: return "EPay.BG";
                    case PaymentProcessor_.Paypal: return "Paypal";
                    case PaymentProcessor_.Interkassa: return "Interkassa.com";
                    case PaymentProcessor_.PaymentOnDelivery: return Dictionary.strPaymentOnDelivery;
                    case PaymentProcessor_.PaymentByBank: return Dictionary.strPaymentByBank;
                    case PaymentProcessor_.PaymentInPlace: return Dictionary.strPaymentInPlace;
                    default: return Dictionary.strPaymentTypeNotDefined;
                }
            }
        }

        public byte Status
        {
            get;
            set;
        }

        /// <summary>
        /// Open and any unlisted status byte both map to the non-paid text, so the label alone
        /// can't tell an open payment from an unknown code.
        /// </summary>
        [NotMapped]
        public string StatusName
        {
            get
            {
                switch ((PaymentStatus)Status)
                {
                    case PaymentStatus.Open: return Dictionary.strNonPaid;
                    case PaymentStatus.Paid: return Dictionary.strPaid;
                    case PaymentStatus.Rejected: return Dictionary.strRejected;
                    case PaymentStatus.Denied: return Dictionary.strDenied;
                    case PaymentStatus.Expired: return Dictionary.strExpired;
                    default: return Dictionary.strNonPaid;
                }
            }
        }

        /// <summary>
        /// Each side of the relation names the other: OrderID points at the StoreOrder navigation,
        /// and StoreOrder points back at OrderID, which Entity Framework treats as the same foreign
        /// key.
        /// </summary>
        [ForeignKey("StoreOrder")]
        public int OrderID
        {
            get;
            set;
        }

        [ForeignKey("OrderID")]
        public StoreOrder StoreOrder
        {
            get;
            set;
        }

        public decimal Total
        {
            get;
            set;
        }

        /// <summary>
        /// Required and at most three characters long, so validation rejects a null, empty or
        /// longer value before saving.
        /// </summary>
        [MaxLength(3), Required]
        public string Currency
        {
            get;
            set;
        }

        [Required]
        public string Description
        {
            get;
            set;
        }

        public DateTime? PaymentDateTime
        {
            get;
            set;
        }

        public long ProformaInvoiceNumber
        {
            get;
            set;
        }

        public byte? ProformaInvoiceRecipientType
        {
            get;
            set;
        }

        /// <summary>
        /// Computed on each read and has no setter. A missing recipient type, or a code that is
        /// neither Company nor Person, yields an empty string; otherwise it yields the localized
        /// type name.
        /// </summary>
        public string ProformaInvoiceRecipientTypeName
        {
            get
            {
                if (!ProformaInvoiceRecipientType.HasValue)
                {
                    return "";
                }

                switch ((UserTypes)ProformaInvoiceRecipientType.Value)
                {
                    case UserTypes.Company: return Dictionary.strUserTypeCompany;
                    case UserTypes.Person: return Dictionary.strUserTypePerson;
                    default: return "";
                }
            }
        }

        [MaxLength(255)]
        public string ProformaInvoiceCompanyName
        {
            get;
            set;
        }

        public string ProformaInvoiceAddress
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string ProformaInvoiceCity
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string ProformaInvoiceMOL
        {
            get;
            set;
        }

        [MaxLength(50)]
        public string ProformaInvoiceBulstat
        {
            get;
            set;
        }

        [MaxLength(50)]
        public string ProformaInvoiceVatNumber
        {
            get;
            set;
        }

        /// <summary>
        /// Stored as a nullable number, so any leading zeros of the entered value are not kept.
        /// </summary>
        public long? ProformaInvoiceEGN
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string ProformaInvoicePersonFirstName
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string ProformaInvoicePersonSecondName
        {
            get;
            set;
        }

        [MaxLength(255)]
        public string ProformaInvoicePersonLastName
        {
            get;
            set;
        }

        public bool? ProformaInvoiceIsVatRegistered
        {
            get;
            set;
        }

        public decimal? ShippingPrice
        {
            get;
            set;
        }

        public bool IssueInvoice
        {
            get;
            set;
        }

        public decimal? Discount
        {
            get;
            set;
        }
    }
}
