// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPObjectMetadata
    {
        internal const string ID = "Id";
        internal const string ProcessWebsURL = "Process webs url";
        internal const string SubWebParameter = "Sub web parameter";
        internal const string TargetContentNode = "Target content node";
        internal const string URL = "Url";
    }
}
