using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>One permission a role definition grants.</summary>
    public sealed class SPPermissionKindInfo
    {
        public PermissionKind PermissionKind;
    }

    /// <summary>The kinds of principal a web's role assignment names.</summary>
    public static class SPIdentity
    {
        public enum SPUserType { User, SecurityGroup, SiteGroup }
    }

    /// <summary>A principal of a web with one role definition it holds there.</summary>
    public sealed class SPIdentityInfo
    {
        public SPIdentity.SPUserType UserType;
        public string Name;
        public string LoginName;
        public SPIdentityRoleAssignment RoleAssignment;
    }

    /// <summary>The role definition one identity holds.</summary>
    public sealed class SPIdentityRoleAssignment
    {
        public SPWebCache.SPRoleCache RoleDefinition;
    }

    /// <summary>A web's role definitions and, per role each principal holds, its identities.</summary>
    public sealed class SPPermissionsOverview
    {
        public readonly List<SPWebCache.SPRoleCache> RoleCache = new List<SPWebCache.SPRoleCache>();
        public readonly List<SPIdentityInfo> IdentityCache = new List<SPIdentityInfo>();
    }

    public partial class SPWebCache
    {
        /// <summary>
        /// Reads the role definitions and role assignments of the web the client context opens;
        /// hidden role definitions (such as limited access) and the identities holding them are
        /// left out unless asked for.
        /// </summary>
        public static async Task<SPPermissionsOverview> getPermissionsOverviewAsync(ClientContext context, SPWebInfo web, bool includeHidden)
        {
            var roles = context.Web.RoleDefinitions;
            var assignments = context.Web.RoleAssignments;
            context.Load(roles);
            context.Load(assignments, a => a.Include(r => r.Member, r => r.RoleDefinitionBindings));
            await context.ExecuteQueryAsync().ConfigureAwait(false);

            var overview = new SPPermissionsOverview();
            overview.RoleCache.AddRange(roles.Where(r => includeHidden || !r.Hidden).Select(r => new SPRoleCache(r)));
            foreach (var assignment in assignments)
            {
                var member = assignment.Member;
                var type = member.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.SharePointGroup ? SPIdentity.SPUserType.SiteGroup
                    : member.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.SecurityGroup ? SPIdentity.SPUserType.SecurityGroup : SPIdentity.SPUserType.User;
                foreach (var binding in assignment.RoleDefinitionBindings)
                {
                    var role = overview.RoleCache.FirstOrDefault(r => r.Name == binding.Name);
                    if (role != null)
                        overview.IdentityCache.Add(new SPIdentityInfo { UserType = type, Name = member.Title, LoginName = member.LoginName, RoleAssignment = new SPIdentityRoleAssignment { RoleDefinition = role } });
                }
            }
            return overview;
        }

        public sealed partial class SPRoleCache
        {
            public SPRoleCache(RoleDefinition role)
            {
                Id = role.Id.ToString();
                Name = Title = role.Name;
                Description = role.Description;
                Hidden = role.Hidden;
                Order = role.Order.ToString();
                PermissionMask = (long)role.BasePermissions.High << 32 | role.BasePermissions.Low;
            }

            /// <summary>The permissions the role's mask grants, one per bit set (kind n is bit n - 1).</summary>
            public IEnumerable<SPPermissionKindInfo> BasePermissionKindInfo =>
                System.Enum.GetValues(typeof(PermissionKind)).Cast<PermissionKind>()
                    .Where(k => k != PermissionKind.EmptyMask && k != PermissionKind.FullMask && (PermissionMask >> ((int)k - 1) & 1) == 1)
                    .Select(k => new SPPermissionKindInfo { PermissionKind = k });
        }
    }
}
