using System;
using System.Collections.Generic;
using System.IO;

namespace DrateVan.Models.Configuration
{
    /// <summary>
    /// The e-mail templates of ~/EmailTemplates/, read once at start; each is a String.Format
    /// text whose numbered places the caller fills.
    /// </summary>
    public static class EmailTemplatesManager
    {
        private static readonly Dictionary<string, string> templates = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public static void Load(string folder)
        {
            lock (templates)
            {
                templates.Clear();
                if (!Directory.Exists(folder))
                {
                    ErrorReport.LogMessage("E-mail templates folder is missing: " + folder);
                    return;
                }
                foreach (var file in Directory.GetFiles(folder, "*.html"))
                {
                    templates[Path.GetFileName(file)] = File.ReadAllText(file);
                }
            }
        }

        /// <summary>The template text; an unknown name throws, as a missing template is a setup fault.</summary>
        public static string GetTemplateData(string templateName)
        {
            lock (templates)
            {
                string data;
                if (!templates.TryGetValue(templateName, out data))
                {
                    throw new FileNotFoundException("E-mail template not loaded: " + templateName, templateName);
                }
                return data;
            }
        }
    }
}
