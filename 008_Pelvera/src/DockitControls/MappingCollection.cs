using System.Collections.Generic;
using System.DirectoryServices.ActiveDirectory;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.UIManagement.Dialogs
{
    /// <summary>
    /// The directory entries the mapping views offer for mapping.
    /// </summary>
    public class MappingCollection
    {
        /// <summary>
        /// Names of the domains of the machine's Active Directory forest; throws where the machine
        /// is in no domain.
        /// </summary>
        public List<string> GetDomains()
        {
            List<string> domains = new List<string>();
            foreach (Domain domain in Forest.GetCurrentForest().Domains)
            {
                domains.Add(domain.Name);
            }
            return domains;
        }
    
        /// <summary>The site's users in FirstGroup, its domain groups in SecondGroup and its SharePoint groups in ThirdGroup.</summary>
        public void LoadTargetUser(LoadFromSPDialog dialog, ref RoleGroup groups)
        {
            Collect(dialog, new SiteMembers(dialog.SiteUrl, RoleDefinition.DefinitionType.DefaultUser, groups));
        }

        /// <summary>The site's permission levels in FirstGroup.</summary>
        public void LoadTargetPermissions(LoadFromSPDialog dialog, ref RoleGroup groups)
        {
            Collect(dialog, new SiteMembers(dialog.SiteUrl, RoleDefinition.DefinitionType.Web, groups));
        }

        private static void Collect(LoadFromSPDialog dialog, SiteMembers collector)
        {
            SharePointRequestManagement requests = new SharePointRequestManagement(dialog.Credentials, string.Empty, SPAuthenticationMode.Windows, StsProvider.SharePointOnPremises, null, false);
            string webApplicationUrl = string.Empty;
            requests.GetSiteCollection(dialog.SiteUrl, ref webApplicationUrl, null);
            requests.ProcessSharePointRequest(RequestType.ProcessTargetRoleDefinitions, collector, true);
        }

        /// <summary>Sorts what a site gives into the three lists of a role group.</summary>
        private class SiteMembers : IRoleCollector
        {
            private readonly RoleGroup groups;

            public SiteMembers(string url, RoleDefinition.DefinitionType type, RoleGroup groups)
            {
                Url = url;
                Type = type;
                this.groups = groups;
            }

            public string Url { get; }
            public string Name { get { return string.Empty; } }
            public RoleDefinition.DefinitionType Type { get; }
            public SPVersionFamily Family { get { return SPVersionFamily.SharePoint2013; } }

            public void OnPrepareCollect(int index) { }

            public void OnEndCollect() { }

            public void OnCollect(CollectedItem result)
            {
                RoleEntry role = result as RoleEntry;
                if (role != null)
                {
                    groups.FirstGroup.Add(role.GetRoleName());
                    return;
                }
                MemberEntry member = (MemberEntry)result;
                switch (member.GetMemberType())
                {
                    case MemberEntry.MemberType.DomainUser: groups.FirstGroup.Add(member.GetName()); break;
                    case MemberEntry.MemberType.DomainGroup: groups.SecondGroup.Add(member.GetName()); break;
                    default: groups.ThirdGroup.Add(member.GetName()); break;
                }
            }
        }
    }
}
