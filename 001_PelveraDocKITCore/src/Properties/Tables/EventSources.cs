// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class EventSources
    {
        internal const string Common = "Common";
        internal const string SPContentTypeCache = "Spcontent type cache";
    }
}
