using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;


namespace DrateVan.Models.Layout
{
    /// <summary>
    /// Class for layout configurations of the store.
    /// </summary>
    [Table("StoreLayoutConfigurations")]
    public class StoreLayoutConfiguration
    {

        #region Default dimensions of a page in the layout editor.

        /// <summary>
        /// Page width (Kendo-window OffsetObject).
        /// </summary>
        public static String PAGE_WIDTH="900px";

        /// <summary>
        /// Page height (Kendo-window OffsetObject).
        /// </summary>
        public static String PAGE_HEIGHT = "600px";

        #endregion

        #region Configuration Properties

        /// <summary>
        /// Configuration ID
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        [Key]
        public int ID
        {
            // The database generates the ID.
            get;
            set;
        }

        /// <summary>
        /// Name of the configuration.
        /// </summary>
        public String Name
        {
            get;
            set;
        }

        /// <summary>
        /// Flag which represents if the configuration is active at the moment
        /// </summary>
        public bool Active
        {
            // Nothing shown enforces that only one configuration is active at a time.
            get;
            set;
        }

        /// <summary>
        /// JSON Configuration of the Configuration
        /// </summary>
        public String Configuration
        {
            get;
            set;
        }

        /// <summary>
        /// Date when the application layout configuration was last modified
        /// </summary>
        public DateTime Version
        {
            // Version holds the last-modified time, not a version number.
            get;
            set;
        }

        #endregion


    }
}
