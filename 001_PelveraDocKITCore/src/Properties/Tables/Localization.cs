// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Localization
    {
        internal const string Log_GrantOrRevokeSiteAdminAccess = "Log grant or revoke site admin access";
        internal const string Log_StorageQuotaExceded = "Log storage quota exceded";
        internal const string RequestString_GetSPSiteQuotaUrl = "Request string get spsite quota url";
        internal const string RequestString_GetspSiteQuatoReportUrl = "Request string getsp site quato report url";
    }
}
