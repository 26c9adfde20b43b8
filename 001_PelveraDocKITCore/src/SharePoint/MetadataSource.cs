/*
 * Holds four settable values that name a metadata source, give its source type, a default value
 * and an internal name, and has no behaviour of its own.
 */
using System.Collections.Concurrent;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Azure;


namespace Pelvera.DocKIT.Core.SharePoint
{
    public class MetadataSource
    {
        // Properties
        public string SourceName { get; set; }
        public MetadataSourceType SourceType { get; set; }
        public string DefaultValue { get; set; }
        public string InternalName { get; set; }

        //Constructor
        public MetadataSource()
        {

        }

    }
}
