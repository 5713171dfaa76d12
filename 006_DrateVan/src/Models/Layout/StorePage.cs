using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace DrateVan.Models.Layout
{
    /// <summary>
    /// An Entity which represents a page (view) in the online store.
    /// </summary>
    [Table("StorePages")]
    public class StorePage
    {
        /// <summary>
        /// A page is kept as one JSON document keyed by ID.
        /// </summary>
        public int ID { get; set; }
        public String Json { get; set; }
    }
}
