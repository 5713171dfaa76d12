using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Text;
using System.Xml;

using DrateVan.Infrastructure.Attributes;


namespace DrateVan.Models.Configuration
{
    /// <summary>
    /// Settings are the public properties marked [StoreSetting]; each one is stored as an XML
    /// element with the same name under the root "store" element.
    /// </summary>
    public class StoreConfiguration
    {
        private String configFilePath;

        /// <summary>
        /// The lazy singleton has no lock, so two threads may each build an instance on first
        /// access.
        /// </summary>
        private static StoreConfiguration configuration { get; set; }
        
        /// <summary>
        /// Gets the current application configuration.
        /// </summary>
        public static StoreConfiguration Configuration {
            get {
                // ConfigurationFilePath must be set before the first access; if it is null,
                // loading is skipped and every property stays at its type default rather than its
                // IfNotExists value.
                if (configuration == null)
                    configuration = new StoreConfiguration(ConfigurationFilePath);
                return configuration;
            }
        }

        /// <summary>
        /// Configuration file path
        /// </summary>
        public static String ConfigurationFilePath { get; set; }

        // Default constructor required for serialization
        public StoreConfiguration()
        {
            
        }

        /// <summary>
        /// Creates the application configuration.
        /// </summary>
        /// <param name="filePath">The configuration file path.</param>
        public StoreConfiguration(String filePath)
        {
            this.configFilePath = filePath;
            // A file that is missing is created with an empty "store" root; an existing file that
            // cannot be loaded raises its error.
            this.LoadConfiguration();
        }
        #region Mail Settings

        [StoreSetting(IfNotExists="")]
        public String SmtpHost { get; set; }

        [StoreSetting(IfNotExists = 25)]
        public int  SmtpPort { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String SmtpUser { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String SmtpPassword { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String SmtpSubject { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String SmtpAdminEmailsList { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String SmtpSender { get; set; }

        #endregion

       

        #region Operator settings

        [StoreSetting(IfNotExists = "3.07.030")]
        public String DBVersion { get; set; }

        [StoreSetting(IfNotExists = 1)]
        public int DefaultPartnerID { get; set; }

        [StoreSetting(IfNotExists = 1)]
        public int DefaultObjectID { get; set; }

        /// <summary>
        /// A null default is turned into the list { 1 } at the end of loading.
        /// </summary>
        [StoreSetting(IfNotExists = null)]
        public List<int> GoodsSourceObjects { get; set; }

        [StoreSetting(IfNotExists = 1)]
        public int DefaultOperatorID { get; set; }

        #endregion

        #region Other settings

        [StoreSetting(IfNotExists = "")]
        public String DefaultCurrency { get; set; }

        [StoreSetting(IfNotExists = 1)]
        public int DefaultCurrencyID { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String DefaultSeoPageTitle { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String DefaultSeoPageKeywords { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String DefaultSeoPageDescription { get; set; }
        #endregion

        #region Merchant information

        [StoreSetting(IfNotExists = "")]
        public String MerchantCountry { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String MerchantCity { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String MerchantAddress { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String MerchantPostCode { get; set; }
        #endregion

        #region Other

        [StoreSetting(IfNotExists=false)]
        public bool UseChat { get; set; }

        [StoreSetting(IfNotExists="Welcome to Telbebex eCommerce Pro!")]
        public String ChatGreeting  { get; set; }

        [StoreSetting(IfNotExists=false)]
        public bool ExpandChatOnStartup  { get; set; }

        [StoreSetting(IfNotExists = false)]
        public bool ShowOldPrice { get; set; }

        [StoreSetting(IfNotExists = true)]
        public bool ShowUnavailableGoods { get; set; }

        [StoreSetting(IfNotExists = false)]
        public bool UseImageForUnavailableGoods { get; set; }

        [StoreSetting(IfNotExists = "")]
        public String UnavailablePicture { get; set; }

        [StoreSetting(IfNotExists = true)]
        public bool ShowProductsWithZeroPrice { get; set; }

        /// <summary>
        /// The pattern is anchored only at the start, so trailing characters after up to 7 digits
        /// still match.
        /// </summary>
        [StoreSetting(IfNotExists = 0)]
        [RegularExpression(@"^[\-]?[0-9]{1,7}")]
        public int UnavailableQuantity { get; set; }

        #endregion

        #region Google Analytics Settings (GAN)

        /// <summary>
        /// Script of Google Analytics
        /// </summary>
       
	    [StoreSetting(IfNotExists = "")]
        public String GANScript { get; set; }

        /// <summary>
        /// UseGAN is true only for a non-empty script; it has no [StoreSetting], so it is never
        /// saved.
        /// </summary>
        public bool UseGAN {
            get
            {
                if (this.GANScript == null) return false;
                if (this.GANScript.Length == 0) return false;
                return true;
            }
        }

        #endregion

        //Price Group
        [StoreSetting(IfNotExists = "RetailPrice")]
        public String PriceGroup { get; set; }

        [StoreSetting(IfNotExists = false)]
        public bool AutoResizeImages { get; set; }


        /// <summary>
        /// Save the configuration to the configuration file.
        /// </summary>
        public void SaveConfiguration()
        {
            // A configuration built with the parameterless constructor has no path, so saving does
            // nothing.
            if (configFilePath == null)
                return;

            XmlDocument doc = new XmlDocument();
            doc.Load(configFilePath);

            // Get all properties that are marked with StoreSetting attribute
            Type type = this.GetType();
            System.Reflection.PropertyInfo[] properties = type.GetProperties();

            foreach (System.Reflection.PropertyInfo info in properties)
            {
                // Check whether the property is decorated with the attribute [StoreSetting]
                if (Attribute.IsDefined(info, typeof(StoreSetting)))
                {
                    // The first element with this tag anywhere in the document is used, not only a
                    // direct child of "store".
                    XmlNode node = doc.GetElementsByTagName(info.Name)[0];
                    if (node == null)
                    {
                        node = doc.CreateNode(XmlNodeType.Element, info.Name, doc.NamespaceURI);
                        // This assumes a "store" element exists; otherwise the indexer gives null
                        // and AppendChild throws.
                        doc.GetElementsByTagName("store")[0].AppendChild(node);
                    }
                    try
                    {
                        node.InnerText = SerializeProperty(info);
                    }
                    catch (Exception)
                    {
                        // SerializeProperty throws for a null value, such as a null string or
                        // list, so the element is left empty instead.
                        node.InnerText = null;
                        continue;
                    }


                }
            }
            // The whole document is written back, so any elements that match no property are kept.
            doc.Save(configFilePath);
        }

        public void SetSettings(StoreConfiguration conf)
        {
            // Both arrays come from GetProperties and are paired by index, which assumes the same
            // order on both sides. That holds when conf has the same type.
            var ownProperties = this.GetType().GetProperties();
            var confProperties = conf.GetType().GetProperties();

            for (int i = 0; i < ownProperties.Length; i++)
            {
                // Check whether the property is decorated with the attribute [StoreSetting]
                if (Attribute.IsDefined(ownProperties[i], typeof(StoreSetting)))
                {
                    // This is a shallow copy, so a list property ends up shared with conf.
                    ownProperties[i].SetValue(this, confProperties[i].GetValue(conf, null), null);
                }
            }
        }

        /// <summary>
        /// Loads the configuration from the configuration file.
        /// </summary>
        private void LoadConfiguration()
        {
            if (configFilePath == null)
                return;

            XmlDocument doc = new XmlDocument();

            try
            {
                // Only a missing file is recreated; an existing file is never overwritten here.
                doc.Load(configFilePath);
            }
            catch (Exception)
            {
                if (System.IO.File.Exists(configFilePath))
                    throw;

                // Create the XMLDocument and save it with the provided path
                XmlDocument tempDoc = new XmlDocument();
                XmlNode node =  tempDoc.CreateNode(XmlNodeType.Element, "store", tempDoc.NamespaceURI);
                tempDoc.AppendChild(node);
                tempDoc.Save(configFilePath);

                // The new empty document is used directly, so every setting takes its default.
                doc = tempDoc;
            }

             

            // Get all properties that are marked with StoreSetting attribute
            Type type = this.GetType();
            System.Reflection.PropertyInfo[] properties = type.GetProperties();

            foreach (System.Reflection.PropertyInfo info in properties)
            {
                // Check whether the property is decorated with the attribute [StoreSetting]
                if (Attribute.IsDefined(info, typeof(StoreSetting)))
                {
                    #region Get the attribute info
                    // An element present in the file is parsed by type; an element that is absent
                    // takes the attribute's IfNotExists value.
                    object[] att = info.GetCustomAttributes(false);

                    // Find the attribute "StoreSetting" among the property's attributes
                    var attVal = att.Where(x => x.ToString() == "StoreSetting").First() as StoreSetting;
                    #endregion

                    #region Initializing from file or creating from the default attribute value

                    // An empty element still goes to DeserializeProperty, so an int or bool
                    // setting with empty text throws from Parse.
                    XmlNode node = doc.GetElementsByTagName(info.Name)[0];
                    if (node == null)
                    {
                        // If this node is not found in the XMLDoc, set it to the default value (provided as an attribute to the property)
                        info.SetValue(this, attVal.IfNotExists, null);
                    }
                    else
                    {
                        // A property type other than string, int, bool or List<int> gets null
                        // here.
                        info.SetValue(this, DeserializeProperty(node.InnerText, info.PropertyType), null);
                    }

                    #endregion
                }

            }

            // Assure that Goods Source Objects is not empty
            if (GoodsSourceObjects == null)
            {
                // This keeps at least one source object; objectID 1 is used when the setting is
                // absent.
                GoodsSourceObjects = new List<int>();
                GoodsSourceObjects.Add(1);
            }

			
        }

        /// <summary>
        /// Converts a string value to an object of type specifed by the second parameter.
        /// </summary>
        /// <param name="nodeText">Object value to be deserialized in string representation.</param>
        /// <param name="propertyType">Type of the object to be deserialized.</param>
        /// <returns>Object representation of the sent value (if exists - otherwise null).</returns>
        private object DeserializeProperty(string nodeText, Type propertyType)
        {
            if (propertyType == typeof(String))
                return nodeText;
            if (propertyType == typeof(int))
                return Int32.Parse(nodeText);
            if (propertyType == typeof(bool))
                return Boolean.Parse(nodeText);
            if (propertyType == typeof(List<int>))
            {
                // Items are split on single spaces and any token that does not parse is dropped,
                // so "1  x 3" gives { 1, 3 }.
                string[] items = nodeText.Split(new char[] { ' ' });
                List<int> result = new List<int>();
                int temp;
                foreach (String item in items)
                    if (Int32.TryParse(item, out temp))
                        result.Add(temp);
                return result;
            }

            // Unsupported types give null, which throws when assigned to a value-type property.
            return null;
        }

        private String SerializeProperty(System.Reflection.PropertyInfo prop)
        {
            if (prop.PropertyType == typeof(List<int>))
            {
                List<int> value = (List<int>)prop.GetValue(this, null);
                StringBuilder result = new StringBuilder();
                foreach (int item in value)
                {
                    // Each item is written with a trailing space, so { 1, 3 } becomes "1 3 ",
                    // which the split on load reads back.
                    result.Append(String.Format("{0} ", item));
                }
                return result.ToString();
            }

            // int and bool use ToString here, giving "True"/"False", which Boolean.Parse accepts
            // on load.
            return prop.GetValue(this, null).ToString();
        }
    }
} 
