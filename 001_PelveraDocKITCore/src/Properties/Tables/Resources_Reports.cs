// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Resources_Reports
    {
        internal const string DistributionList = "Distribution list";
        internal const string Information = "Information";
        internal const string ListLevelSecurity = "List level security";
        internal const string ListLevelSecurity_ExceptionMessage = "List level security exception message";
        internal const string ListLevelSecurity_InheritsPermission = "List level security inherits permission";
        internal const string Migration = "Migration";
        internal const string NetworkUserAccount = "Network user account";
        internal const string ReplicatorReport_RoleAssignment_LOG = "{0}/{1}";
        internal const string SecurityGroup = "Security group";
        internal const string Success = "Success";
        internal const string Target_ListInfo = "Target list info";
        internal const string Target_ListInfo_Warning = "Target list info warning";
    }
}
