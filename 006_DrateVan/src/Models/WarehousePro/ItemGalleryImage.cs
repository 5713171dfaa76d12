/*
 * Plain holder for one gallery image: its link, thumbnail link and two file names;
 * ItemGalleryFolder fills only Link and CalcFileName.
 */
namespace DrateVan.Models.WarehousePro
{
    public class ItemGalleryImage
    {
        public string Link
        {
            get;
            set;
        }

        public string ThumbLink
        {
            get;
            set;
        }

        public string ImageFileName
        {
            get;
            set;
        }

        public string CalcFileName
        {
            get;
            set;
        }
    }
}
