/*
 * Manages the store's picture files on disk under ~/Content/Gallery and returns the links,
 * statuses and file results that callers pass on. Item pictures sit in a folder named by the item
 * ID and are listed newest first, so the first one is the main picture. Thumbnails are made on
 * demand beside their source, and the _thumb part of their names keeps them out of listings.
 * Common gallery operations resolve paths against the gallery root and refuse those that fall
 * outside it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.Hosting;
using System.Web.Mvc;
using DrateVan.Models.Common;
using DrateVan.Models.WarehousePro;
using MessagingToolkit.QRCode.Codec;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>
    /// The picture files of the store under ~/Content/Gallery: one folder an item (its ID), the
    /// common gallery (StaticContent and any folders the admin makes), thumbnails beside their
    /// pictures, and the items' QR codes. The newest picture of an item is its main one.
    /// </summary>
    public class MediaService : IMediaService
    {
        private const string GalleryRoot = "~/Content/Gallery";
        /// <summary>
        /// Used both as a link and, prefixed with ~, as a mapped file path for the placeholder
        /// picture.
        /// </summary>
        private const string DefaultImage = "/Content/Images/noimage.png";
        /// <summary>
        /// Extensions are compared in lower case against this list, both when listing folders and
        /// when accepting uploads.
        /// </summary>
        private static readonly string[] imageExtensions = { ".jpg", ".jpeg", ".png", ".gif", ".bmp" };

        public string ThumbSuffix
        {
            get { return "_thumb"; }
        }

        private static string MapPath(string virtualPath)
        {
            return HostingEnvironment.MapPath(virtualPath);
        }

        private static string GalleryPath
        {
            // The trailing separator is trimmed so that InsideGallery can compare either by
            // equality or by root plus one separator.
            get { return Path.GetFullPath(MapPath(GalleryRoot)).TrimEnd(Path.DirectorySeparatorChar); }
        }

        /// <summary>The full path of a folder or file under the gallery; null outside it.</summary>
        private static string InsideGallery(string path)
        {
            // GetFullPath resolves .. segments first. The separator check then keeps a sibling
            // such as Content\Gallery2 from counting as inside Content\Gallery.
            var full = Path.GetFullPath(path).TrimEnd(Path.DirectorySeparatorChar);
            var root = GalleryPath;
            return full.Equals(root, StringComparison.OrdinalIgnoreCase) || full.StartsWith(root + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
                ? full
                : null;
        }

        private bool IsPicture(FileInfo file)
        {
            // Any file whose base name contains _thumb counts as a thumbnail and is left out of
            // listings.
            return imageExtensions.Contains(file.Extension.ToLowerInvariant())
                && !Path.GetFileNameWithoutExtension(file.Name).Contains(ThumbSuffix);
        }

        private static OperationStatus Status(bool ok, string message)
        {
            return new OperationStatus { Status = ok, Message = message };
        }

        public void AddDefaultImage(StoreItem item)
        {
            if (item.Gallery == null)
            {
                item.Gallery = new List<ItemGalleryImage>();
            }
            // The placeholder is added only when no picture was found, and it serves as both link
            // and thumbnail.
            if (item.Gallery.Count == 0)
            {
                item.Gallery.Add(new ItemGalleryImage { Link = DefaultImage, ThumbLink = DefaultImage, ImageFileName = Path.GetFileName(DefaultImage), CalcFileName = Path.GetFileName(DefaultImage) });
            }
        }

        public void InitializeItemGallery(StoreItem item)
        {
            // The gallery is rebuilt from the folder on each call, replacing whatever list the
            // item had.
            item.Gallery = new List<ItemGalleryImage>();
            var folder = new DirectoryInfo(MapPath(GalleryRoot + "/" + item.ID + "/"));
            if (folder.Exists)
            {
                // Pictures are ordered by newest write time first, and SetMainImage relies on this
                // order to choose the main picture.
                foreach (var file in folder.GetFiles().Where(IsPicture).OrderByDescending(x => x.LastWriteTime))
                {
                    // Thumbnails are served through GetImageThumb, with the file name URL-encoded
                    // for the query.
                    item.Gallery.Add(new ItemGalleryImage
                    {
                        Link = "/Content/Gallery/" + item.ID + "/" + file.Name,
                        ThumbLink = "/Media/GetImageThumb?imgFileName=" + HttpUtility.UrlEncode(file.Name) + "&itemID=" + item.ID,
                        ImageFileName = file.Name,
                        CalcFileName = file.Name
                    });
                }
            }
            AddDefaultImage(item);
            item.QRCodeLink = "/Media/QRGen?itemID=" + item.ID;
        }

        /// <summary>
        /// The picture scaled to fit width x height (aspect kept), as JPEG; made once and kept
        /// beside the picture. A missing picture gives the default one.
        /// </summary>
        public FileResult GetImageThumb(string imgFileName, int itemID, int width, int height)
        {
            var folder = MapPath(GalleryRoot + "/" + itemID + "/");
            // GetFileName drops any folder part of the requested name. A name with no file behind
            // it gets the placeholder PNG.
            var source = Path.Combine(folder, Path.GetFileName(imgFileName ?? ""));
            if (!File.Exists(source))
            {
                return new FilePathResult(MapPath("~" + DefaultImage), "image/png");
            }

            // For example, wine.png at 200x150 gives wine_thumb_200x150.jpg, so each size gets its
            // own cached file.
            var thumb = Path.Combine(folder, Path.GetFileNameWithoutExtension(source) + ThumbSuffix + "_" + width + "x" + height + ".jpg");
            // A thumbnail is rebuilt when it is missing or older than its picture, for example
            // after SetMainImage touches the picture.
            if (!File.Exists(thumb) || File.GetLastWriteTime(thumb) < File.GetLastWriteTime(source))
            {
                using (var image = Image.FromFile(source))
                {
                    // Scaling never enlarges: 800x600 into 200x200 gives scale min(1, 0.25, 0.333)
                    // = 0.25 and a 200x150 thumbnail.
                    var scale = Math.Min(1.0, Math.Min((double)width / image.Width, (double)height / image.Height));
                    // The size is at least one pixel each way, so a zero target size still yields
                    // a 1x1 image.
                    var w = Math.Max(1, (int)(image.Width * scale));
                    var h = Math.Max(1, (int)(image.Height * scale));
                    using (var bitmap = new Bitmap(w, h))
                    using (var graphics = Graphics.FromImage(bitmap))
                    {
                        graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                        graphics.DrawImage(image, 0, 0, w, h);
                        bitmap.Save(thumb, ImageFormat.Jpeg);
                    }
                }
            }
            return new FilePathResult(thumb, "image/jpeg");
        }

        /// <summary>A PNG QR code of the item's product page on the domain.</summary>
        public FileResult QRcodesGenerator(string domain, int itemID)
        {
            var encoder = new QRCodeEncoder { QRCodeScale = 4 };
            // The code encodes an http link to /ProductPage/{itemID} on the given domain.
            using (var bitmap = encoder.Encode("http://" + domain + "/ProductPage/" + itemID))
            using (var stream = new MemoryStream())
            {
                bitmap.Save(stream, ImageFormat.Png);
                // ToArray copies the bytes before the stream and the bitmap are disposed.
                return new FileContentResult(stream.ToArray(), "image/png");
            }
        }

        public List<ItemGalleryImage> GetCommonGalleryPanel()
        {
            // Only the top level of StaticContent is listed, and a missing folder gives an empty
            // list. Each picture serves as its own thumbnail.
            var folder = new DirectoryInfo(MapPath(GalleryRoot + "/StaticContent/"));
            if (!folder.Exists)
            {
                return new List<ItemGalleryImage>();
            }
            return folder.GetFiles().Where(IsPicture).OrderByDescending(x => x.LastWriteTime)
                .Select(x => new ItemGalleryImage { Link = "/Content/Gallery/StaticContent/" + x.Name, ThumbLink = "/Content/Gallery/StaticContent/" + x.Name, ImageFileName = x.Name, CalcFileName = x.Name })
                .ToList();
        }

        public ItemGalleryFolder GetCommonGalleryFolderStructure()
        {
            // The gallery root is created if absent. Both it and the site root are passed without
            // a trailing separator.
            Directory.CreateDirectory(GalleryPath);
            return new ItemGalleryFolder(GalleryPath, Path.GetFullPath(MapPath("~/")).TrimEnd(Path.DirectorySeparatorChar));
        }

        /// <summary>
        /// Saves an uploaded picture into the folder: under a new unique name (rename), or under
        /// its own name, over a file of that name only with replaceOldFiles.
        /// </summary>
        public OperationStatus AddImage(HttpPostedFileBase imageFile, string path, bool replaceOldFiles = false, bool rename = true)
        {
            if (imageFile == null || imageFile.ContentLength == 0)
            {
                return Status(false, Resources.Dictionary.strAlertNoUploadFile);
            }
            // The extension of the client's file name decides acceptance and is compared in lower
            // case.
            var extension = Path.GetExtension(imageFile.FileName).ToLowerInvariant();
            if (!imageExtensions.Contains(extension))
            {
                return Status(false, Resources.Dictionary.strAlertPleaseProvideCorrectData);
            }

            // With rename the name is 32 hex digits from a new GUID plus the extension. Otherwise
            // backslashes become slashes, so GetFileName also strips a Windows-style client path.
            var fileName = rename ? Guid.NewGuid().ToString("N") + extension : Path.GetFileName(imageFile.FileName.Replace('\\', '/'));
            var target = Path.Combine(path, fileName);
            // Without replaceOldFiles, an existing file of that name is refused; with it, SaveAs
            // writes over the file.
            if (File.Exists(target) && !replaceOldFiles)
            {
                return Status(false, Resources.Dictionary.strAlertDataStoreError);
            }

            try
            {
                // The folder is created before saving. IO failures are logged and reported as a
                // store error.
                Directory.CreateDirectory(path);
                imageFile.SaveAs(target);
            }
            catch (IOException ex)
            {
                ErrorReport.LogError(ex);
                return Status(false, Resources.Dictionary.strAlertDataStoreError);
            }
            return Status(true, Resources.Dictionary.strAlertDataStoredSuccessfully);
        }

        /// <summary>Deletes the picture and the thumbnails made of it.</summary>
        public OperationStatus DeleteImage(string imageFileName, string path)
        {
            // Only the last segment of imageFileName is used. An empty name or a missing file
            // reports a delete error.
            var name = Path.GetFileName(imageFileName ?? "");
            var file = Path.Combine(path, name);
            if (name.Length == 0 || !File.Exists(file))
            {
                return Status(false, Resources.Dictionary.strAlertDeleteError);
            }
            File.Delete(file);
            // Thumbnails follow GetImageThumb's naming, so wine.png's thumbnails such as
            // wine_thumb_200x150.jpg match the pattern wine_thumb_*.
            foreach (var thumb in Directory.GetFiles(path, Path.GetFileNameWithoutExtension(name) + ThumbSuffix + "_*"))
            {
                File.Delete(thumb);
            }
            return Status(true, Resources.Dictionary.strAlertDeleteSuccessful);
        }

        /// <summary>A folder of the common gallery, by its path under ~/Content/Gallery.</summary>
        public OperationStatus CreateFolder(string path)
        {
            // Leading slashes are trimmed so that Path.Combine treats the path as relative to the
            // gallery. A folder outside the gallery, or one that already exists, is refused.
            var folder = InsideGallery(Path.Combine(GalleryPath, (path ?? "").TrimStart('/', '\\')));
            if (folder == null || Directory.Exists(folder))
            {
                return Status(false, Resources.Dictionary.strAlertDataStoreError);
            }
            Directory.CreateDirectory(folder);
            return Status(true, Resources.Dictionary.strAlertDataStoredSuccessfully);
        }

        public OperationStatus DeleteFolder(string path)
        {
            var folder = InsideGallery(Path.Combine(GalleryPath, (path ?? "").TrimStart('/', '\\')));
            // The gallery root itself is refused. Any other existing folder is deleted with all
            // its contents.
            if (folder == null || folder.Equals(GalleryPath, StringComparison.OrdinalIgnoreCase) || !Directory.Exists(folder))
            {
                return Status(false, Resources.Dictionary.strAlertDeleteError);
            }
            Directory.Delete(folder, true);
            return Status(true, Resources.Dictionary.strAlertDeleteSuccessful);
        }

        /// <summary>Makes the picture the newest of its folder, which lists it first.</summary>
        public OperationStatus SetMainImage(string imageFileName, string path)
        {
            var file = Path.Combine(path, Path.GetFileName(imageFileName ?? ""));
            if (!File.Exists(file))
            {
                return Status(false, Resources.Dictionary.strAlertEditError);
            }
            // Touching the write time moves the picture to the front of InitializeItemGallery's
            // order and makes its cached thumbnails stale.
            File.SetLastWriteTime(file, DateTime.Now);
            return Status(true, Resources.Dictionary.strAlertEditSuccessful);
        }

        /// <summary>A picture of the common gallery by its link, e.g. "/Content/Gallery/Banners/a.jpg".</summary>
        public OperationStatus DeleteCommonGalleryImage(string imageName)
        {
            // The leading / and ~ are trimmed and the link is mapped from the site root, so
            // /Content/Gallery/Banners/a.jpg becomes ~/Content/Gallery/Banners/a.jpg. A file
            // outside the gallery is refused.
            var file = InsideGallery(MapPath("~/" + (imageName ?? "").TrimStart('/', '~')));
            if (file == null || !File.Exists(file))
            {
                return Status(false, Resources.Dictionary.strAlertDeleteError);
            }
            // Going through DeleteImage also removes the picture's thumbnails from the same
            // folder.
            return DeleteImage(Path.GetFileName(file), Path.GetDirectoryName(file));
        }
    }
}
