// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.SharePoint
{
    internal static partial class SharePointResource
    {
        internal const string TargetListCreationFailed = "Target list creation failed";
    }
}
