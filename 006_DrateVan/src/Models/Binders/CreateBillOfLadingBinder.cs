/*
 * Builds a bill-of-lading creation model from posted form fields, reading each nested field by its
 * bracketed name such as "ShipmentInfo[Palletized]". Numbers and flags are parsed strictly. Any
 * parse failure makes the binder return null instead of a partial model, so callers must check for
 * null.
 */
using ShippingDetails.Models;
using DrateVan.Models.ViewModels;
using Speedy_Services;
using System.Web.Mvc;

namespace DrateVan.Models.Binders
{
    /// <summary>
    /// Binder for CreateBillofLading
    /// </summary>
    public class CreateBillofLadingBinder : IModelBinder
    {
        public object BindModel(ControllerContext controllerContext, ModelBindingContext bindingContext)
        {
            var request = controllerContext.HttpContext.Request;
            var response = controllerContext.HttpContext.Response;
            CreateBillOfLadingModel result;
            try 
            {
                // int.Parse and bool.Parse throw on a missing field (null) or on text such as "on"
                // or "1" for a flag; bool.Parse accepts only "true" or "false", in any case.
                int orderId = int.Parse(request.Form.Get("OrderId"));
                ShipmentInfo shipmentInfo = new ShipmentInfo
                {
                    BroughtToOffice = bool.Parse(request.Form.Get("ShipmentInfo[BroughtToOffice]")),
                    ToBeCalled = bool.Parse(request.Form.Get("ShipmentInfo[ToBeCalled]")),
                    Palletized = bool.Parse(request.Form.Get("ShipmentInfo[Palletized]")),
                    PayerType = int.Parse(request.Form.Get("ShipmentInfo[PayerType]"))
                };

                // Text fields are taken as sent; a missing one stays null and does not fail the
                // binding.
                Address sourceAddress = new Address
                {
                    Country = request.Form.Get("SourceAddress[Country]"),
                    City = request.Form.Get("SourceAddress[City]"),
                    PostCode = request.Form.Get("SourceAddress[PostCode]"),
                    StreetNo = request.Form.Get("SourceAddress[StreetNo]"),
                    BlockNo = request.Form.Get("SourceAddress[BlockNo]"),
                    EntranceNo = request.Form.Get("SourceAddress[EntranceNo]"),
                    AppartamentNo = request.Form.Get("SourceAddress[AppartamentNo]"),
                    Note = request.Form.Get("SourceAddress[Note]"),
                };

                // The sender phone is read from the PhoneNumber key of this group, not from a key
                // named after the SenderPhoneNumber property.
                SpeedyDeliveryParams speedyDeliveryParams = new SpeedyDeliveryParams
                {
                    BackDocumentsRequest = bool.Parse(request.Form.Get("SpeedyDeliveryParams[BackDocumentsRequest]")),
                    BackReceiptRequest = bool.Parse(request.Form.Get("SpeedyDeliveryParams[BackReceiptRequest]")),
                    ServiceTypeId = int.Parse(request.Form.Get("SpeedyDeliveryParams[ServiceTypeId]")),
                    PartnerNameSender = request.Form.Get("SpeedyDeliveryParams[PartnerNameSender]"),
                    Contents = request.Form.Get("SpeedyDeliveryParams[Contents]"),
                    Packing = request.Form.Get("SpeedyDeliveryParams[Packing]"),
                    SenderPhoneNumber = request.Form.Get("SpeedyDeliveryParams[PhoneNumber]"),
                };

                // Reached only when every parse above has succeeded.
                result = new CreateBillOfLadingModel
                {
                    OrderId = orderId,
                    ShipmentInfo = shipmentInfo,
                    SourceAddress = sourceAddress,
                    SpeedyDeliveryParams = speedyDeliveryParams
                };
            }
            catch
            {
                // Any exception above lands here, so one bad field discards the whole model.
                result = null;
            }
            return result;
        }
    }   
}
