/*
 * Declares payment handling: reading and saving the payments configuration, and building ePay,
 * PayPal and Interkassa details for an order. It also lists payment types as a string dictionary
 * and looks up or records payment details by proforma invoice number.
 */
namespace DrateVan.Infrastructure.Services.Payments
{
    using System.Collections.Generic;
    using System.Web;
    using DrateVan.Models.Configuration;
    using DrateVan.Models.Payments;
    using Models;
    using DrateVan.Models.Common;
    using DrateVan.Infrastructure.Repositories;
    using DrateVan.Models.Orders;

    public interface IPaymentsService
    {
        StorePaymentsConfiguration PaymentConfiguration { get; }
        EpayPayment GetEpayPaymentDetails(int orderID);
        PaypalPayment GetPaypalPaymentDetails(int orderID);
        InterkassaPayment GetInterkassaPaymentDetails(int orderID, string domainName);
        Dictionary<string, string> GetPaymentTypes();
        StorePaymentDetails GetPaymentDetailsByInvoiceNumber(long proformaInvoiceNo);
        /// <summary>
        /// Records a PaymentStatus together with the processor's response text for the invoice.
        /// </summary>
        bool SavePaymentDetails(long proformaInvoiceNo, PaymentStatus status, string paymentProcessorResponse);
        bool SavePaymentSettings(StorePaymentsConfiguration conf);
    }   
}
