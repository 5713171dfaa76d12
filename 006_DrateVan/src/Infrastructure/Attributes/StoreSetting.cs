/*
 * Marks a property with an optional fallback value held in IfNotExists, which other code can read
 * through reflection.
 */
#region

using System;

#endregion

namespace DrateVan.Infrastructure.Attributes
{
    [AttributeUsage(AttributeTargets.Property)]
    public class StoreSetting : Attribute
    {
        #region Public Constructors

        public StoreSetting()
        {
        }

        /// <summary>
        /// Passing the fallback positionally, as in [StoreSetting(5)], is equivalent to setting
        /// IfNotExists by name.
        /// </summary>
        public StoreSetting(object ifNotExists)
        {
            this.IfNotExists = ifNotExists;
        }

        #endregion

        #region Public Properties

        public object IfNotExists { get; set; }

        #endregion

        #region Public Methods and Operators

        public override string ToString()
        {
            return "StoreSetting";
        }

        #endregion
    }
}
