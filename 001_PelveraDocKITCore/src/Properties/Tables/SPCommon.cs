// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPCommon
    {
        internal const string SharePointDateTimeFormat = "yyyy-MM-dd'T'HH:mm:ss'Z'";
        internal const string UrlSplitter = "Url splitter";
    }
}
