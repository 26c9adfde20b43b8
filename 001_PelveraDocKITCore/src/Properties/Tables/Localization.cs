// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Localization
    {
        internal const string Log_GrantOrRevokeSiteAdminAccess = "Log grant or revoke site admin access";
        internal const string Log_StorageQuotaExceded = "Log storage quota exceded";
        internal const string RequestString_GetSPSiteQuotaUrl = "{0}/_api/site/Usage";
        internal const string RequestString_GetspSiteQuatoReportUrl = "{0}/_api/site";
    }
}
