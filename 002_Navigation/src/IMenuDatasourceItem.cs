namespace Navigation
{
    /// <summary>
    /// Interface contains all need methodes for indentify menu item
    /// </summary>
    public interface IMenuDatasourceItem
    {
        /// <summary>
        /// Gets or sets item unique identifier
        /// </summary>
        int ItemID
        {
            // Children point to this value through ParentId. DynamicMenu expands each value once.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets menu text
        /// </summary>
        string Text 
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets item url
        /// </summary>
        string Url
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets item parent id
        /// </summary>
        int ParentId
        {
            // Items whose ParentId equals the menu's RootIdentifier are shown at the top level.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets item image
        /// </summary>
        string ItemImagePath
        {
            // A null or empty path means the link is rendered without an image.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets target
        /// </summary>
        string Target
        {
            get;
            set;
        }
    }
}
