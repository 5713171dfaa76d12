using DrateVan.Models.Layout;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace DrateVan.Infrastructure.Services
{
    /// <summary>
    /// Holds every store layout view read from one folder of xml files, kept for the life of the
    /// process.
    /// </summary>
    public class ViewsSettingsServices
    {
        /// <summary>
        /// Cashed store views
        /// </summary>
        private static List<StoreLayoutView> _views;

        public static List<StoreLayoutView> getViews(string path)
        {
            // Only the first call reads the folder; later calls return the same list whatever path
            // they pass.
            if (_views == null)
            {
                initViews(path);
            }
            return _views;
        }

        /// <summary>
        /// Reads from xml file all store views
        /// </summary>
        private static void initViews(string path)
        {
            // The list is kept only once every file has been read, so if one file throws, the next
            // call reads the folder again.
            List<StoreLayoutView> views = new List<StoreLayoutView>();

            string[] files = Directory.GetFiles(path);
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreComments = true;
            XmlReader reader;
            XmlDocument doc;
            foreach (string file in files)
            {
                // One view per file in the folder, with no filter on the file extension.
                reader = XmlReader.Create(file, settings);
                try
                {
                    doc = new XmlDocument();
                    doc.Load(reader);
                    views.Add(new StoreLayoutView(doc));
                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Dispose();
                    }
                }
            }
            _views = views;
        }
    }
}
