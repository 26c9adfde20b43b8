// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.SharePoint
{
    internal static partial class LogConstants
    {
        internal const string Default = "Default";
        internal const string GetSiteInformationError = "Get site information error";
    }
}
