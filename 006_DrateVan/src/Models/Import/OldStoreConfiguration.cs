/*
 * Holds mail, operator and SEO settings as plain settable properties with no logic, defaults or
 * validation, so unset strings stay null and unset ints stay zero.
 */
using System;

namespace DrateVan.Models.Import
{
    public class OldStoreConfiguration
    {

        #region Mail Settings

        public String SmtpHost { get; set; }
        public String SmtpUser { get; set; }
        public String SmtpPassword { get; set; }
        /// <summary>
        /// Property names mix casing (smtpSender beside SmtpHost), so code that maps by name must
        /// match each name exactly.
        /// </summary>
        public String smtpSender { get; set; }
        public String smtpSubject { get; set; }
        public String mailsList { get; set; }
        #endregion

        #region Operator settings

        public int partnerID { get; set; }
        public int objectID { get; set; }
        public int operatorID { get; set; }
        public int defaultGroupID { get; set; }

        #endregion

        #region static SEO
        public String pageTitle { get; set; }
        public String seoKeywords { get; set; }
        public String seoDescription { get; set; }
        #endregion
    }
}
