/*
 * License form data: domain, serial number and license code.
 */
using System;
using System.Collections.Generic;
using DrateVan.Filters;

namespace DrateVan.Models.ViewModels
{
    public class LicenseViewModel
    {
        public String DomainName { get; set; }
        public String SerialNumber { get; set; }
        public String LicenseCode { get; set; }

         /// <summary>
         /// Nothing is stored here; each read returns Lpk.DomainNames directly.
         /// </summary>
         public List<String> Domains
        {
            get {
                return Lpk.DomainNames;
            }
        }
        
    }
}
