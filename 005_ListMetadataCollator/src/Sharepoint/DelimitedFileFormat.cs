/*
 * Names three file formats: comma-separated, tab-delimited and OpenXml.
 */
namespace ListMetadataCollator.Sharepoint
{
    public enum DelimitedFileFormat
    {
        CommaSeperarted,
        TabDelimited,
        OpenXml
    }
}
