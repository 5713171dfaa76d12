/*
 * Serves product images and QR codes, mostly by passing a target size in pixels to IMediaService.
 * Thumbnail sizes come from appSettings and the large view uses a fixed 1000 by 1000. When
 * automatic resizing is off, the normal thumbnail falls back to the stored file.
 */
using DrateVan.Infrastructure.Services;
using DrateVan.Models.Configuration;
using System;
using System.Configuration;
using System.Web;
using System.Web.Mvc;
using System.Web.Routing;

namespace DrateVan.Controllers
{
    public class MediaController : LocalizationController
    {
        IMediaService mediaService;

        public MediaController(IMediaService _mediaService)
        {
            mediaService = _mediaService;
        }

        public FileResult GetImageThumb(string imgFileName, int itemID)
        {
            // Convert.ToInt32 returns 0 for a missing setting, so an absent key passes a width or
            // height of 0 to the service.
            int width = Convert.ToInt32(ConfigurationManager.AppSettings["DefaultThumbnailWidth"]);
            int height = Convert.ToInt32(ConfigurationManager.AppSettings["DefaultThumbnailHeight"]);

            if (StoreConfiguration.Configuration.AutoResizeImages)
            {
                return mediaService.GetImageThumb(imgFileName, itemID, width, height);
            }
            else
            {
                // Path.GetFileName drops any directory part of the supplied name, so only files
                // directly inside the item's gallery folder are served, always labelled
                // image/jpeg.
                return File("/Content/Gallery/" + itemID + "/" + System.IO.Path.GetFileName(imgFileName), "image/jpeg");
            }
        }

        public FileResult GetImageThumbBig(string imgFileName, int itemID)
        {
            int width = 1000;
            int height = 1000;

            return mediaService.GetImageThumb(imgFileName, itemID, width, height);
        }

        public FileResult GetSelectedImageThumbInGallery(string imgFileName, int itemID)
        {
            int width = Convert.ToInt32(ConfigurationManager.AppSettings["BigImageInGalleryWidth"]);
            int height = Convert.ToInt32(ConfigurationManager.AppSettings["BigImageInGalleryHeight"]);

            return mediaService.GetImageThumb(imgFileName, itemID, width, height);
        }

        public FileResult QRGen(int itemID)
        {
            return mediaService.QRcodesGenerator(Request.Url.Host, itemID);

        }
    }
}
