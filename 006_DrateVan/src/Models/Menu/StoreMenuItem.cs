/*
 * Entity for one menu entry stored in the StoreMenu table, with link, text, parent, position and
 * SEO fields. A few unmapped properties exist only in memory for display, such as the group name
 * and the child list used to build a tree.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Resources;
using DrateVan.Infrastructure.Validators;

namespace DrateVan.Models.Menu
{
    [Table("StoreMenu")]
    public class StoreMenuItem
    {
        [Key, DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int ID { get; set; }

        [MaxLength(255)]
        public string Title { get; set; }

        public string Code { get; set; }

        [MaxLength(255)]
        [Required]
        public string Text { get; set; }

        [Required]
        public string Link { get; set; }

        public string SeoLink { get; set; }

        public int ParentID { get; set; }

        public int Position { get; set; }

        public bool Target { get; set; }

        public bool IsVisible { get; set; }

        public int MenuGroupID { get; set; }

        /// <summary>
        /// Computed on every read from MenuGroupID: 1 gives the localized products-categories text,
        /// 2 and 3 give fixed English labels, and any other value gives "Custom".
        /// </summary>
        [NotMapped]
        public string MenuGroupName
        {
            get
            {
                switch (this.MenuGroupID)
                {
                    case 1: return Dictionary.strProductsCategories;
                    case 2: return "Header";
                    case 3: return "Footer";
                    default: return "Custom";
                }
            }
        }

        /// <summary>
        /// Not stored; ParentText and StoreMenuChild both stay null until a caller sets them.
        /// </summary>
        [NotMapped]
        public string ParentText { get; set; }

        [NotMapped]
        public List<StoreMenuItem> StoreMenuChild { get; set; }

        public int? WHPGroupID { get; set; }

        [SEOLinkValidator]
        public string SeoLinkAsText
        {
            get;
            set;
        }

        [KeywordsValidator]
        public string SeoKeywords
        {
            get;
            set;
        }

        public string SeoDescription
        {
            get;
            set;
        }
    }
}
