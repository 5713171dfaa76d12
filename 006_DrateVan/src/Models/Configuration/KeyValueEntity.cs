using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using DrateVan.Models.DBContext;
using System.Threading;
using System.Globalization;

namespace DrateVan.Models.Configuration
{
    /// <summary>
    /// This is base key value entity
    /// All configuration entities must inherit it
    /// </summary>
    public abstract class KeyValueEntity
    {
        protected Boolean _loaded;

        /// <summary>
        /// This method gets all entity properties
        /// then from database gets all key value pairs (where key is equal to property name)
        /// and load properties with the key value
        /// </summary>
        public virtual void Load()
        {
            // A data context of its own for each call, as the repositories have: requests do not
            // share one, and each call reads the rows as they are now.
            var settingsContext = new ECommerceProDataContext();
            // This changes the current thread's culture object itself, so later formatting on the
            // thread also uses dot separators and dd.MM.yyyy dates.
            CultureInfo cultureInfo = Thread.CurrentThread.CurrentCulture;
            cultureInfo.NumberFormat.NumberDecimalSeparator = ".";
            cultureInfo.NumberFormat.CurrencyDecimalSeparator = ".";
            cultureInfo.DateTimeFormat.DateSeparator = ".";
            cultureInfo.DateTimeFormat.LongDatePattern = "dd.MM.yyyy";
            cultureInfo.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy";
            cultureInfo.DateTimeFormat.TimeSeparator = ":";
            cultureInfo.DateTimeFormat.LongTimePattern = "HH:mm:ss";
            cultureInfo.DateTimeFormat.ShortTimePattern = "HH:mm:ss";
            PropertyInfo[] props = GetType().GetProperties();
            for (int index = 0; index < props.Length; ++index)
            {
                PropertyInfo prop = props[index];
                //Get property from databse
                StoreSettings propHolder = (from x in settingsContext.StoreSettings
                                            where x.Key == prop.Name
                                            select x).FirstOrDefault();
                // Properties with no row keep their current values.
                if (propHolder != null)
                {
                    var tc = TypeDescriptor.GetConverter(prop.PropertyType);
                    // Values are parsed with the culture set above, for example "12.50" as a
                    // decimal number.
                    prop.SetValue(this, tc.ConvertFromString(propHolder.Value), null);
                }
            }
        }

        /// <summary>
        /// This method gets all entity properties
        /// then from database gets all key value pairs (where key is equal to property name)
        /// and save properties  with the key value
        /// </summary>
        public virtual void Save()
        {
            var settingsContext = new ECommerceProDataContext();
            PropertyInfo[] props = GetType().GetProperties();
            for (int index = 0; index < props.Length; ++index)
            {
                PropertyInfo prop = props[index];
                //Get property from databse
                StoreSettings propHolder = (from x in settingsContext.StoreSettings
                                            where x.Key == prop.Name
                                            select x).FirstOrDefault();
                if (propHolder == null)
                {
                    propHolder = new StoreSettings();
                    settingsContext.StoreSettings.Add(propHolder);
                }
                propHolder.Key = prop.Name;
                try
                {
                    object value = prop.GetValue(this, null);
                    object[] attributes = prop.GetCustomAttributes(typeof(System.ComponentModel.DefaultValueAttribute), false);
                    // A null value falls back to DefaultValue when the property has one; otherwise
                    // ToString throws and the row gets an empty string.
                    if (value == null && attributes.Length > 0)
                        value = (attributes[0] as System.ComponentModel.DefaultValueAttribute).Value;
                    propHolder.Value = value.ToString();
                }
                catch (NullReferenceException ex)
                {
                    propHolder.Value = "";
                    ErrorReport.LogError(ex);
                }
            }
            // Marks the entity as needing a reload after saving.
            _loaded = false;

            // All properties are saved in one call, so new and changed rows are written together.
            settingsContext.SaveChanges();
        }
    }
}
