/*
 * Reads database connection settings and the UI language from an XML config file under the web
 * root, decrypting each value, and reports the outcome as an OperationStatus instead of throwing.
 * Load fills the public properties as it meets matching <add> elements, so after a failure some of
 * them may already be set. The language entry also sets CultureName through InitCulture. Only OLE
 * and ODBC database types are accepted.
 */
using System;
using System.IO;
using Telbebex.Common;
using static Telbebex.Common.CommonModule;
using System.Xml;
using System.Web;

namespace DrateVan.Models.Configuration
{
    /// <summary>
    /// Loader for configuration file
    /// for database and language
    /// </summary>
    public class AppConfigLoader
    {
        public string InitialCatalog { get; set; }
        public string DataSource { get; set; }
        public string UserID { get; set; }
        public string Password { get; set; }
        public int LanguageID { get; set; }
        public string CultureName { get; set; }

        public Common.OperationStatus Load()
        {
            // Needs a current HTTP context; outside a request HttpContext.Current is null and this
            // line throws before the try.
            string configFilePath = HttpContext.
                Current.
                Server.
                MapPath("~/Config/App.config");
            if (!File.Exists(configFilePath))
            {
                string errMessage = "Telbebex Warehouse Pro configuration file (App.config) is missing!";
                ErrorReport.LogMessage(errMessage);
                return new Common.OperationStatus 
                {
                    Status = false,
                    Message = errMessage
                };
            }
            else
            {
                XmlTextReader reader = new XmlTextReader(configFilePath);
                // With no resolver, DTDs and external entities that the file references are not
                // fetched.
                reader.XmlResolver = null;
                bool inAppSettingsNode = false;
                try
                {
                    reader.WhitespaceHandling = WhitespaceHandling.None;
                    // Reads node by node in document order, so a key may appear anywhere in the
                    // file and a repeated key overwrites the earlier value.
                    reader.Read();
                    while (!reader.EOF)
                    {
                        // Only records that an appSettings element occurred; <add> elements are
                        // read wherever they stand, inside it or not.
                        if (reader.Name == "appSettings")
                        {
                            inAppSettingsNode = true;
                        }
                        if (reader.Name == "add")
                        {
                            string key = reader.GetAttribute("key");
                            // Keys match case-insensitively, e.g. "ServerName" and "servername".
                            // An <add> without a key attribute, or an end tag named add, gives
                            // null here and throws, which ends in the catch below.
                            switch (key.ToLower())
                            {
                                case "language":
                                    // A decrypted value that is not a number throws
                                    // FormatException, which the catch reports as a failed status.
                                    LanguageID = Convert.ToInt32(Crypto.DecryptText(reader.GetAttribute("value")));
                                    InitCulture();
                                    break;
                                case "databasetype":
                                    TDBAccessType databaseType = (TDBAccessType)Convert.ToByte(Crypto.DecryptText(reader.GetAttribute("value")));
                                    // Any type other than OLE or ODBC stops reading at once and
                                    // fails, even if other settings were already read.
                                    if (databaseType != TDBAccessType.OLE &&
                                        databaseType != TDBAccessType.ODBC)
                                    {
                                        string errMessage = Resources.Dictionary.strAlertDatabaseTypeNotSupported;
                                        reader.Close();
                                        ErrorReport.LogMessage(errMessage);
                                        return new Common.OperationStatus
                                        {
                                            Status = false,
                                            Message = errMessage
                                        };
                                    }
                                    break;
                                case "servername":
                                    DataSource = Crypto.DecryptText(reader.GetAttribute("value"));
                                    break;
                                case "databasename":
                                    InitialCatalog = Crypto.DecryptText(reader.GetAttribute("value"));
                                    break;
                                case "username":
                                    UserID = Crypto.DecryptText(reader.GetAttribute("value"));
                                    break;
                                case "userpassword":
                                    Password = Crypto.DecryptText(reader.GetAttribute("value"));
                                    break;
                                default:
                                    break;
                            }
                        }
                        reader.Read();
                    }
                    reader.Close();
                }
                catch (Exception ex)
                {
                    // Every read or decryption error comes here: it is logged, the file is closed,
                    // and the exception text becomes the message.
                    ErrorReport.LogError(ex);
                    reader.Close();
                    return new Common.OperationStatus
                    {
                        Status = false,
                        Message = ex.Message
                    };
                }
                // Checked after the whole file was read, so a file with valid <add> entries but no
                // appSettings element still fails.
                if (!inAppSettingsNode) 
                {
                    return new Common.OperationStatus
                    {
                        Status = false,
                        Message=Resources.Dictionary.strAlertInvalidAppConfig
                    };
                }
                return new Common.OperationStatus 
                { 
                    Status = true 
                };
            }
        }

        private void InitCulture()
        {
            // Narrowed to byte before the enum cast; a value with no case below leaves CultureName
            // as it was.
            TLanguage tLang = (TLanguage)(byte)LanguageID;
            switch (tLang)
            {
                case TLanguage.Bulgarian:
                    CultureName = "bg-bg";
                    break;
                case TLanguage.English:
                    CultureName = "en-en";
                    break;
                case TLanguage.Russian:
                    CultureName = "ru-ru";
                    break;
                default:
                    break;
            }
        }
    }
}
