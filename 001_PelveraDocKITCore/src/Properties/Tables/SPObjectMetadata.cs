// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPObjectMetadata
    {
        internal const string ID = "d:Id";
        internal const string ProcessWebsURL = "{0}/_api/web/webs/add";
        internal const string SubWebParameter = "SP.WebCreationInformation";
        internal const string TargetContentNode = "//m:properties";
        internal const string URL = "d:Url";
    }
}
