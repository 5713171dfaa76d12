/*
 * Keeps courier options in one shared instance built on KeyValueEntity, which supplies loading and
 * saving. GetInstance creates the instance on first use and calls Load whenever it is not yet
 * loaded. Saving also rebuilds the SpeedyClient held in application state, so the stored client is
 * replaced with one built from the new sp_ credentials. The sp_ fields also feed GetShipmentInfo,
 * the sa_ fields feed GetSourceAddress, and the ddp_ fields hold an on/off flag and a non-negative
 * price.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using ShippingDetails.Models;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel;
using DrateVan.Models.Configuration;

namespace DrateVan.Models.Couriers
{
    public class CouriersSettings : KeyValueEntity
    {
        /// <summary>
        /// The single instance shared by the whole process and handed out by GetInstance.
        /// </summary>
        private static CouriersSettings _couriersSettings;

        public static CouriersSettings GetInstance()
        {
            if (_couriersSettings == null)
            {
                _couriersSettings = new CouriersSettings();
            }

            // Checked on every call, so Load runs again each time while _loaded stays false.
            if (!_couriersSettings._loaded)
                _couriersSettings.Load();

            return _couriersSettings;
        }

        public override void Save()
        {
            base.Save();
            // Runs only after base.Save returns, so a save that throws leaves the existing
            // application client in place.
            CreateCourierClients();
        }

        /// <summary>
        /// Speedy is the only courier this can return; the list is empty when sp_Activated is
        /// false.
        /// </summary>
        public List<Courier> GetActiveCouriers()
        {
            var result = new List<Courier>();

            if (sp_Activated)
                result.Add(Courier.Speedy);

            return result;
        }

        public void CreateCourierClients()
        {
            // Needs a live HTTP request, because application state is reached through
            // HttpContext.Current.
            var application = System.Web.HttpContext.Current.Application;

            application.Lock();
            // When sp_Activated is false nothing is written, so any earlier SpeedyClient entry
            // stays in application state.
            if (sp_Activated)
                application["SpeedyClient"] = new SpeedyServices.SpeedyClient(
                    sp_UserName,
                    sp_Password,
                    Speedy_Services.Speedy_Soap_Service.paramLanguage.BG);

            application.UnLock();
        }

        /// <summary>
        /// Nullable with a default of true; Use_DDP returns true if the stored value was never set.
        /// </summary>
        [DefaultValue(true)]
        public bool? ddp_Activated { get; set; }

        /// <summary>
        /// Range keeps the price non-negative whenever validation runs.
        /// </summary>
        [Range(0, Double.MaxValue)]
        public double ddp_Price { get; set; }

        public bool Use_DDP()
        {
            return ddp_Activated ?? true;
        }

        public ShipmentInfo GetShipmentInfo()
        {
            var result = new ShipmentInfo()
            {
                BroughtToOffice = sp_BroughtToOffice,
                Palletized = sp_Palletized,
                PayerType = sp_PayerType,
                ToBeCalled = sp_ToBeCalled,
            };

            return result;
        }

        public bool sp_Activated { get; set; }

        public string sp_UserName { get; set; }

        public string sp_Password { get; set; }

        public bool sp_BroughtToOffice { get; set; }

        public bool sp_Palletized { get; set; }

        public int sp_PayerType { get; set; }

        public bool sp_ToBeCalled { get; set; }

        /// <summary>
        /// Builds a new Address from the sa_ fields on each call; sa_Phone becomes PhoneNumber.
        /// </summary>
        public Address GetSourceAddress()
        {
            var result = new Address()
            {
                AppartamentNo = sa_AppartamentNo,
                BlockNo = sa_BlockNo,
                City = sa_City,
                Country = sa_Country,
                EntranceNo = sa_EntranceNo,
                Note = sa_Note,
                PostCode = sa_PostCode,
                StreetName = sa_StreetName,
                StreetNo = sa_StreetNo,
                PhoneNumber = sa_Phone
            };

            return result;
        }

        public string sa_Phone { get; set; }

        public string sa_Country { get; set; }

        public string sa_City { get; set; }

        public string sa_PostCode { get; set; }

        public string sa_StreetName { get; set; }

        public string sa_StreetNo { get; set; }

        public string sa_BlockNo { get; set; }

        public string sa_EntranceNo { get; set; }

        public string sa_AppartamentNo { get; set; }

        public string sa_Note { get; set; }
    }
}
