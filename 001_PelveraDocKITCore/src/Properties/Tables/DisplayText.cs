// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class DisplayText
    {
        internal const string AuditColumnSite = "Audit column site";
        internal const string ErrorMessageSiteCreateRole = "Error message site create role";
        internal const string ErrorMessageSiteCreateRoleAssignment = "Error message site create role assignment";
        internal const string ProgressReportItemPermission = "Progress report item permission";
        internal const string ProgressReportRoleAssignments = "Progress report role assignments";
        internal const string ProgressReportUrlStructure = "{0}/{1}";
        internal const string ProgressReportWebPermission = "Progress report web permission";
        internal const string ReplicationActionCheck = "Replication action check";
        internal const string ReplicationSiteSourceNotFoundRemark = "Replication site source not found remark";
        internal const string ReplicationStatusInProgress = "Replication status in progress";
        internal const string ReplicationStatusReplicated = "Replication status replicated";
        internal const string ReplicationStatusSkipped = "Replication status skipped";
    }
}
