namespace Navigation
{
    /// <summary>
    /// Menu enumiration
    /// </summary>
    public enum OrientationMode
    {
        /// <summary>
        /// The default value 0 has no name here, and the menu treats it like Vertical.
        /// </summary>
        Vertical=1,
        Horizontal=2
    }
}
