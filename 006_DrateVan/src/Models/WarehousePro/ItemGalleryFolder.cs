/*
 * Builds a tree of gallery folders from disk. The constructor lists one directory's files as
 * images, newest write first, and recurses into each subdirectory with the same server root.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace DrateVan.Models.WarehousePro
{
    public class ItemGalleryFolder
    {
        public string Name
        {
            get;
            set;
        }

        public List<ItemGalleryFolder> SubFolders;

        public List<ItemGalleryImage> Images;

        public ItemGalleryFolder(string path, string serverPath)
        {
            var dir = new DirectoryInfo(path);

            Name = dir.Name;

            SubFolders = new List<ItemGalleryFolder>();
            Images = new List<ItemGalleryImage>();


            var files = dir.GetFiles().OrderByDescending(x => x.LastWriteTime);
            var dirs = dir.GetDirectories();

            // Turns the absolute path into a site-relative one: with serverPath C:\site and path
            // C:\site\img\a it yields /img/a, so path must begin with serverPath.
            var dirPath = ("\\" + path.Substring(serverPath.Length).TrimStart('\\', '/')).Replace('\\', '/');

            foreach (var file in files)
            {
                var link = dirPath + "/" + file.Name;

                Images.Add(new ItemGalleryImage() {Link = link, CalcFileName = file.Name});
            }

            foreach (var directory in dirs)
            {
                SubFolders.Add(new ItemGalleryFolder(directory.FullName, serverPath));
            }
        }
    }
}
