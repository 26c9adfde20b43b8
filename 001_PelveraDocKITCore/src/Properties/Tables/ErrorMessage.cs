// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class ErrorMessage
    {
        internal const string ErrorCategory_Replication = "Error category replication";
        internal const string ErrorCode_Replication_Site = "Error code replication site";
        internal const string ErrorCode_Replication_SiteCheckError_1 = "Error code replication site check error";
        internal const string ErrorCode_Replication_SiteCheckError_2 = "Error code replication site check error";
        internal const string ErrorCode_Replication_SitePermission = "Error code replication site permission";
        internal const string ErrorCode_Replication_SitePermission_2 = "Error code replication site permission";
        internal const string ErrorCode_Replication_SitePermission_4 = "Error code replication site permission";
        internal const string ErrorCode_Replication_SiteService = "Error code replication site service";
    }
}
