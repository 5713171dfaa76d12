using System;
using System.Collections.Generic;
using System.Xml;

namespace DrateVan.Models.Layout
{
    public class StoreLayoutView
    {
        public String ViewName
        {
            get;
            set;
        }

        public String ViewDescription
        {
            get;
            set;            
        }

        public String ThumbnailLink
        {
            get;
            set;
        }

        public List<StoreLayoutViewSetting> Configuration
        {
            get;
            set;
        }

        /// <summary>
        /// The "name", "description", "thumbnailLink" and "configurations" elements are all
        /// required; a missing one makes Item(0) null and the constructor throws.
        /// </summary>
        public StoreLayoutView (XmlDocument doc)
        {
            this.ViewName = doc.GetElementsByTagName("name").Item(0).InnerText;
            this.ViewDescription = doc.GetElementsByTagName("description").Item(0).InnerText;
            this.ThumbnailLink = doc.GetElementsByTagName("thumbnailLink").Item(0).InnerText;
            this.Configuration = new List<StoreLayoutViewSetting>();

            XmlNodeList list = doc.GetElementsByTagName("configurations").Item(0).ChildNodes;

            foreach (XmlNode configNode in list)
            {
                // Each child must carry "default" and "type" attributes, or this throws. A comment
                // or text node among the children also throws, because it has no attributes.
                StoreLayoutViewSetting s = new StoreLayoutViewSetting()
                { 
                    Name = configNode.Name,
                    Default = configNode.Attributes["default"].Value,
                    Value = configNode.Attributes["type"].Value 
                };

                // Reverse value/name in the case of render priority, since the 
                // view setting has been written in the order
                // <renderPriority type="true" default="index">
                // instead of
                // <renderPriority index="string" default="true"

                if (configNode.Name == "renderPriority")
                {
                    // For renderPriority, Name ends up holding the "type" attribute and Value
                    // holds the literal "renderPriority".
                    String temp = configNode.Name;
                    s.Name = s.Value;
                    s.Value = temp;
                }

                // The settings keep the order in which they appear in the file.
                this.Configuration.Add(s);
            }
        }

    }

    /// <summary>
    /// Designates information about a store layout setting.
    /// </summary>
    public struct StoreLayoutViewSetting
    {

        /// <summary>
        /// Name of the option.
        /// </summary>
        public String Name
        {
            get;
            set;
        }

        /// <summary>
        /// Type (boolean / string / etc.)
        /// </summary>
        public String Value
        {
            get;
            set;
        }

        /// <summary>
        /// Default value of the option.
        /// </summary>
        public String Default
        {
            get;
            set;
        }
    }
}
