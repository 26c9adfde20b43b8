/*
 * Holds a metadata source's name, its source type and a default value, all freely settable.
 */
using MetadataSourceType = Pelvera.DocKIT.Core.SharePoint.MetadataSourceType;
namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    internal class MetadataSource
    {
        internal string SourceName { get; set; }

        internal MetadataSourceType SourceType { get; set; }

        internal string DefaultValue { get; set; }
    }
}
