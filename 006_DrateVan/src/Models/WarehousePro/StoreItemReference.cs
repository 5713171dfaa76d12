/*
 * Entity in StoreItemReferences that keeps web-shop data for one stock item, joined to StoreItem
 * through ItemID: HTML description, visibility, courier parameters and SEO fields. Courier data
 * comes in through UpdateCourierParams and goes out partly through the Dimensions property.
 */
using System.ComponentModel.DataAnnotations.Schema;
using DrateVan.Models.ViewModels;
using DrateVan.Infrastructure.Validators;
using ShippingDetails.Models;

namespace DrateVan.Models.WarehousePro
{
    [Table("StoreItemReferences")]
    public class StoreItemReference
    {
        public int ID
        {
            get;
            set;
        }

        public string HtmlDescription
        {
            get;
            set;
        }

        public bool IsVisible
        {
            get;
            set;
        }

        public int ItemID
        {
            get;
            set;
        }

        public bool IsFragile
        {
            get;
            set;
        }

        public double Weight
        {
            get;
            set;
        }

        public double Width
        {
            get;
            set;
        }

        public double Height
        {
            get;
            set;
        }

        public double Depth
        {
            get;
            set;
        }

        public bool IsDeliverable
        {
            get;
            set;
        }

        [ForeignKey("ItemID")]
        public StoreItem StoreItem
        {
            get;
            set;
        }

        /// <summary>
        /// Copies the six courier fields from prms onto this row. ID, ItemID, the description and
        /// the SEO fields are untouched, and nothing is saved here.
        /// </summary>
        public void UpdateCourierParams(ItemForCourierParams prms)
        {
            IsDeliverable = prms.IsDeliverable;
            IsFragile = prms.IsFragile;
            Weight = prms.Weight;
            Width = prms.Width;
            Height = prms.Height;
            Depth = prms.Depth;
        }

        /// <summary>
        /// Builds a new Dimensions object on each read from the stored width, height and depth.
        /// Weight is not part of it, and changes to the returned object do not flow back.
        /// </summary>
        [NotMapped]
        public Dimensions Dimensions
        {
            get
            {
                return new Dimensions
                {
                    Depth = Depth,
                    Height = Height,
                    Width = Width
                };
            }
        }

        [SEOLinkValidator]
        public string SeoLink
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
