namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Says whether a filter targets folders or files; Folder is zero, the default.
    /// </summary>
    public enum FilterType
    {
        /// <summary>
        /// The filter applies to folders.
        /// </summary>
        Folder,

        /// <summary>
        /// The filter applies to files.
        /// </summary>
        File
    }
}
