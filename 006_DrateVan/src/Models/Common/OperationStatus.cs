/*
 * Result objects with a success flag and message texts, returned by operations. Three entity
 * classes are mapped to tables: timed item accents, submissions logged with IP and URL, and item
 * visits by user.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Web;

namespace DrateVan.Models.Common
{
    public class OperationStatus
    {
        public bool Status { get; set; }

        public string Message { get; set; }

        public string Error { get; set; }
    }

    public class ConfigLoadOperationStatus : OperationStatus
    {
        public string ConfigName { get; set; }

        public string[] NewImages { get; set; }
    }

    public class RegisterOperationStatus : OperationStatus
    {
        public Dictionary<string,string[]> Errors { get; set; }
    }

    /// <summary>
    /// With no Table attribute, its table name follows the data context's conventions.
    /// </summary>
    public class StoreAccent
    {
        /// <summary>
        /// The database assigns the ID on insert, for this entity and for the two below.
        /// </summary>
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }

        public int ItemID { get; set; }

        public DateTime EndDate { get; set; }

        /// <summary>
        /// Public, so that it is mapped, stored and read like the other columns.
        /// </summary>
        public byte AccentType { get; set; }
    }

    [Table("StoreSubmissions")]
    public class StoreSubmission
    { 
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }
        [Required]
        [MaxLength(15)]
        public string IP { get; set; }
        [Required]
        public DateTime SubmissionDate { get; set; }
        [Required]
        public string Url { get; set; }
    }

    [Table("StoreStatistics")]
    public class StoreTracker
    {
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }
        /// <summary>
        /// Plain integer columns, with no foreign-key mapping declared here.
        /// </summary>
        public int UserID { get; set; }
        public int ItemID { get; set; }
        public DateTime VisitDateTime { get; set; }
        public string IPAddress { get; set; }
    }
}
