/*
 * Delimited export formats: comma, tab or OpenXml, fixed at 0–2.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum DelimitedFileFormat
    {
        CommaSeparated = 0,
        TabDelimited = 1,
        OpenXml = 2
    }
}
