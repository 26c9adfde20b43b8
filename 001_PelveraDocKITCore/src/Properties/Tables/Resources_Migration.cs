// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Resources_Migration
    {
        internal const string MigrateListPermission_UnresolvedUsers = "Unresolved users: {0}. ";
        internal const string Validation_Migration_SetRoleAssignment_Error = "The role assignment of {0} could not be set on list {1} at {2}.";
    }

    internal static partial class Resources_Metadata
    {
        internal const string MigrateListPermission = "{0}/_api/web/lists(guid'{1}')/breakroleinheritance(copyRoleAssignments=false,clearSubscopes=true)";
        internal const string SetPermissions = "{0}/_api/web/lists(guid'{1}')/roleassignments/addroleassignment(principalid={2},roledefid={3})";
    }

    internal static partial class Globalization
    {
        internal const string GENERATE_PING_SUCCESS = "Completed";
        internal const string GENERATING_PING = "In progress";
        internal const string ReportsPermissions = "Permissions";
        internal const string ReportsRoleAssignment = "RoleAssignment";
        internal const string SPACE = " ";
        internal const string SPGroup = "SharePoint group";
    }
}
