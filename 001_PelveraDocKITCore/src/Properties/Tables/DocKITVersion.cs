// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.SharePoint
{
    internal static partial class DocKITVersion
    {
        internal const string VersionHeader = "DocKIT Core";
    }
}
