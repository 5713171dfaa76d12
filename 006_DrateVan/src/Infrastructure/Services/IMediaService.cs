/*
 * Declares image handling for store items and a shared gallery. It covers default images and
 * per-item galleries, resized thumbnails and QR codes returned as MVC file results. It also covers
 * uploading and deleting images, creating and deleting folders, and choosing a main image, each
 * reporting an OperationStatus.
 */
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Web;
using System.Web.Configuration;
using System.Web.Mvc;
using DrateVan.Models.Configuration;
using MessagingToolkit.QRCode.Codec;
using DrateVan.Infrastructure.Discounts;
using DrateVan.Models.Common;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Infrastructure.Services
{
    using Telbebex.Common;

	/// <summary>
	/// Сервис за работа с графични файлове и обекти
    /// </summary>
    public interface IMediaService
    {
        string ThumbSuffix { get; }

        void AddDefaultImage(StoreItem item);

        void InitializeItemGallery(StoreItem item);

        FileResult GetImageThumb(string imgFileName, int itemID, int width, int height);

        FileResult QRcodesGenerator(string domain, int itemID);
        
        List<ItemGalleryImage> GetCommonGalleryPanel();

        ItemGalleryFolder GetCommonGalleryFolderStructure();

        /// <summary>
        /// Callers that omit the flags get replaceOldFiles false and rename true.
        /// </summary>
        OperationStatus AddImage(HttpPostedFileBase imageFile, string path, bool replaceOldFiles = false, bool rename = true);

        OperationStatus DeleteImage(string imageFileName, string path);

        OperationStatus CreateFolder(string path);

        OperationStatus DeleteFolder(string path);

        OperationStatus SetMainImage(string imageFileName, string path);

        OperationStatus DeleteCommonGalleryImage(string imageName);
    }
}
