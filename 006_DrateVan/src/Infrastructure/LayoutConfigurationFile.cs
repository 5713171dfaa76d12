/*
 * Packs a layout configuration, with the gallery pictures its text mentions, into a zip under
 * Content/Configurations, and unpacks such a zip back into a new configuration and site files.
 * Both directions share one layout: the configuration is a single .json entry at the archive root,
 * and each picture sits under its forward-slash path from the site root. Extraction therefore puts
 * files back where their links point. The load returns the new configuration's name and the links
 * of the files it wrote.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Web;
using DrateVan.Infrastructure.Services;
using DrateVan.Models.Common;

namespace DrateVan.Infrastructure
{
    /// <summary>
    /// A layout configuration as a zip file, to move it between stores: "{name}.json" holds the
    /// configuration, every other entry is a file of the site (a gallery image the layout uses)
    /// under its path from the site root.
    /// </summary>
    public static class LayoutConfigurationFile
    {
        /// <summary>Where CreateConfigurationFileZip writes, under the site root.</summary>
        public const string ConfigurationsFolder = "Content/Configurations";

        /// <summary>
        /// Writes Content/Configurations/{configName}.zip: the configuration text and the gallery
        /// files (under Content/Gallery) that it names.
        /// </summary>
        public static void CreateConfigurationFileZip(string configName, string configuration, string rootPath)
        {
            var folder = Path.Combine(rootPath, ConfigurationsFolder);
            Directory.CreateDirectory(folder);
            // Only the last segment of configName is kept, so the zip lands in the configurations
            // folder.
            var zipPath = Path.Combine(folder, Path.GetFileName(configName) + ".zip");
            // ZipFile.Open in Create mode fails on a file that already exists, so an older zip of
            // the same name is removed first.
            if (File.Exists(zipPath))
            {
                File.Delete(zipPath);
            }

            using (var zip = ZipFile.Open(zipPath, ZipArchiveMode.Create))
            {
                // The entry is kept at the archive root because LoadConfigurationFromZip takes a
                // .json entry only when its full name has no slash.
                var entry = zip.CreateEntry(Path.GetFileName(configName) + ".json");
                using (var writer = new StreamWriter(entry.Open()))
                {
                    writer.Write(configuration ?? "");
                }

                var gallery = Path.Combine(rootPath, "Content", "Gallery");
                if (Directory.Exists(gallery) && configuration != null)
                {
                    foreach (var file in Directory.GetFiles(gallery, "*", SearchOption.AllDirectories))
                    {
                        // For example, rootPath D:\site and file D:\site\Content\Gallery\5\a.jpg
                        // give Content/Gallery/5/a.jpg, the form used in links.
                        var relative = file.Substring(rootPath.Length).TrimStart('/', '\\').Replace('\\', '/');
                        // This is a plain case-insensitive substring test: a picture is packed if
                        // its relative path appears anywhere in the configuration text.
                        if (configuration.IndexOf(relative, StringComparison.OrdinalIgnoreCase) >= 0)
                        {
                            zip.CreateEntryFromFile(file, relative);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds the configuration of an uploaded zip under its file name and unpacks its other
        /// files against the site root; a name that exists already is refused.
        /// </summary>
        public static ConfigLoadOperationStatus LoadConfigurationFromZip(HttpPostedFileBase configFile, IStoreLayoutConfigurationService service, string rootPath)
        {
            var status = new ConfigLoadOperationStatus { Status = false };
            // An absent or empty upload fails before the archive is opened.
            if (configFile == null || configFile.ContentLength == 0)
            {
                status.Message = Resources.Dictionary.strAlertNoUploadFile;
                return status;
            }

            try
            {
                using (var zip = new ZipArchive(configFile.InputStream, ZipArchiveMode.Read))
                {
                    // The first .json entry at the archive root is the configuration. Any other
                    // .json entry is handled like any other site file.
                    var configEntry = zip.Entries.FirstOrDefault(x => !x.FullName.Contains("/") && x.Name.EndsWith(".json", StringComparison.OrdinalIgnoreCase));
                    if (configEntry == null)
                    {
                        status.Message = Resources.Dictionary.strAlertPleaseProvideCorrectData;
                        return status;
                    }

                    // The name comes from the entry, e.g. Summer.json gives Summer. A name that is
                    // already known stops the load before any file is written.
                    status.ConfigName = Path.GetFileNameWithoutExtension(configEntry.Name);
                    if (service.ConfigurationExists(status.ConfigName))
                    {
                        status.Message = Resources.Dictionary.strConfigAlreadyExists;
                        return status;
                    }

                    string configuration;
                    using (var reader = new StreamReader(configEntry.Open()))
                    {
                        configuration = reader.ReadToEnd();
                    }

                    var root = Path.GetFullPath(rootPath);
                    var newImages = new List<string>();
                    // Directory entries have an empty Name and are skipped, since their folders
                    // are created from the file paths.
                    foreach (var entry in zip.Entries.Where(x => x != configEntry && x.Name.Length > 0))
                    {
                        var target = Path.GetFullPath(Path.Combine(root, entry.FullName));
                        // An entry whose resolved path does not start with the site root is
                        // skipped and not extracted.
                        if (!target.StartsWith(root, StringComparison.OrdinalIgnoreCase))
                        {
                            continue;
                        }
                        Directory.CreateDirectory(Path.GetDirectoryName(target));
                        // Files already at the same path are overwritten.
                        entry.ExtractToFile(target, true);
                        newImages.Add("/" + entry.FullName);
                    }

                    // The configuration is added only after the extraction loop ends. Exceptions
                    // other than InvalidDataException reach the caller.
                    service.AddConfiguration(status.ConfigName, configuration);
                    status.NewImages = newImages.ToArray();
                    status.Status = true;
                    status.Message = Resources.Dictionary.strConfigCreateSuccessfull;
                }
            }
            catch (InvalidDataException ex)
            {
                // InvalidDataException marks an upload that cannot be read as a zip.
                ErrorReport.LogError(ex);
                status.Message = Resources.Dictionary.strAlertPleaseProvideCorrectData;
            }
            return status;
        }
    }
}
