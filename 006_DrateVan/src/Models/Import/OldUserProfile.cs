/*
 * Carries one user's account, contact and company fields as plain properties, with no validation
 * or logic.
 */
using System;

namespace DrateVan.Models.Import
{
    public class OldUserProfile
    {
        public String Username { get; set; }
        public String Password { get; set; }
        public String Address { get; set; }
        public String Names { get; set; }
        public String PostCode { get; set; }
        public String Phone { get; set; }
        public String Email { get; set; }
        public String VatNumber { get; set; }
        public String Bulstat { get; set; }
        public String MOL { get; set; }
        /// <summary>
        /// UserType is a short, so it holds only values from -32768 to 32767.
        /// </summary>
        public short UserType { get; set; }
        // Telbebex specific
        public int PartnerID { get; set; }
    }
}
