namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Where a field's value came from; the numbers stay fixed so stored records map back to the
    /// same source.
    /// </summary>
    public enum MetadataSourceType
    {
        /// <summary>
        /// Default SharePoint Library, List metadata value 
        /// </summary>
        SharePointDefault = 0,

        /// <summary>
        /// Metadata read from Manifest file
        /// </summary>
        MetadataFile = 1,

        /// <summary>
        /// Metadata read from File properties
        /// </summary>
        FileProperties = 2,

        /// <summary>
        /// Default metadata value
        /// </summary>
        DefaultValue = 3,

        /// <summary>
        /// Run time properties
        /// </summary>
        RunTimeProperties = 4
    }
}
