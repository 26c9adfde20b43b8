using System;
using System.Linq;
using System.Net;
using System.Xml;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.UserGroupManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.SharePoint.Remoting
{
    /// <summary>A site a collection reads from; told before the first and after the last result.</summary>
    public interface ICollectionSource
    {
        string Url { get; }
        void OnPrepareCollect(int index);
        void OnEndCollect();
    }

    /// <summary>Receives each collected result.</summary>
    public interface ICollector : ICollectionSource
    {
        void OnCollect(CollectedItem result);
    }

    public interface IVersionAware
    {
        SPVersionFamily Family { get; }
    }

    /// <summary>Collects a site's roles, or its members when Type is DefaultUser.</summary>
    public interface IRoleCollector : ICollector, IVersionAware
    {
        string Name { get; }
        RoleDefinition.DefinitionType Type { get; }
    }

    public abstract class CollectedItem
    {
    }

    /// <summary>A permission level (role definition) of a site.</summary>
    public class RoleEntry : CollectedItem
    {
        private readonly string _name;

        public RoleEntry(string name)
        {
            _name = name;
        }

        public string GetRoleName()
        {
            return _name;
        }
    }

    /// <summary>A user, a domain group or a SharePoint group of a site.</summary>
    public class MemberEntry : CollectedItem
    {
        public enum MemberType
        {
            DomainUser,
            DomainGroup,
            SharePointGroup
        }

        private readonly string _name;
        private readonly MemberType _type;

        public MemberEntry(string name, MemberType type)
        {
            _name = name;
            _type = type;
        }

        public string GetName()
        {
            return _name;
        }

        public MemberType GetMemberType()
        {
            return _type;
        }
    }

    public class RoleDefinition
    {
        /// <summary>What a role collection reads: a web's roles, a group's or a role's members, or the site's users and groups.</summary>
        public enum DefinitionType
        {
            Web,
            SharePointGroup,
            RoleDefinition,
            DefaultUser
        }
    }
}

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    public class CSecuritySettings
    {
        /// <summary>The security settings' name for a role collection's kind, with its value.</summary>
        public enum DefinitionType
        {
            DefaultUser = Pelvera.SharePoint.Remoting.RoleDefinition.DefinitionType.DefaultUser
        }
    }

    /// <summary>The web a site address opens, and its server version (the SPVersionFamily value).</summary>
    public class CSharepointWeb
    {
        public string Url { get; internal set; }
        public int Type { get; internal set; }
    }

    public class CSharepointSiteCollection
    {
        public CSharepointWeb MainWeb { get; internal set; }
    }

    /// <summary>
    /// Requests to a SharePoint site with the given account, through the SharePoint utilities'
    /// sign-in context and the UserGroup web service.
    /// </summary>
    public class SharePointRequestManagement
    {
        private readonly ICredentials _credentials;
        private SPClaimsContext _context;

        public SharePointRequestManagement(ICredentials credentials, string parity, SPAuthenticationMode authenticationMode, StsProvider provider, object proxy, bool useCurrentContext)
        {
            _credentials = credentials;
        }

        /// <summary>Signs in to url and gives its web; webApplicationUrl gets the address's scheme and host.</summary>
        public CSharepointSiteCollection GetSiteCollection(string url, ref string webApplicationUrl, object options)
        {
            _context = SPClaimsContext.CreateContextAsync(url, _credentials).Result;
            webApplicationUrl = new Uri(url).GetLeftPart(UriPartial.Authority);
            return new CSharepointSiteCollection { MainWeb = new CSharepointWeb { Url = _context.Web.Url, Type = (int)_context.VersionFamily } };
        }

        /// <summary>
        /// Hands the collector the site's permission levels, or, for DefaultUser, its users, domain
        /// groups and SharePoint groups (with the groups' own members when collectGroups is set).
        /// </summary>
        public void ProcessSharePointRequest(RequestType type, IRoleCollector collector, bool collectGroups)
        {
            collector.OnPrepareCollect(0);
            using (UserGroup service = new UserGroup(_context) { Url = collector.Url.TrimEnd('/') + "/_vti_bin/UserGroup.asmx" })
            {
                if (collector.Type != RoleDefinition.DefinitionType.DefaultUser)
                {
                    foreach (XmlElement role in Elements(service.GetRolesAndPermissionsForSite(), "Role"))
                    {
                        collector.OnCollect(new RoleEntry(role.GetAttribute("Name")));
                    }
                }
                else
                {
                    foreach (XmlElement user in Elements(service.GetAllUserCollectionFromWeb(), "User"))
                    {
                        bool domainGroup = string.Equals(user.GetAttribute("IsDomainGroup"), "True", StringComparison.OrdinalIgnoreCase);
                        collector.OnCollect(new MemberEntry(user.GetAttribute("LoginName"), domainGroup ? MemberEntry.MemberType.DomainGroup : MemberEntry.MemberType.DomainUser));
                    }
                    if (collectGroups)
                    {
                        foreach (XmlElement group in Elements(service.GetGroupCollectionFromWeb(), "Group"))
                        {
                            collector.OnCollect(new MemberEntry(group.GetAttribute("Name"), MemberEntry.MemberType.SharePointGroup));
                        }
                    }
                }
            }
            collector.OnEndCollect();
        }

        private static System.Collections.Generic.IEnumerable<XmlElement> Elements(XmlNode answer, string name)
        {
            return answer == null ? Enumerable.Empty<XmlElement>() : answer.SelectNodes(".//*[local-name()='" + name + "']").OfType<XmlElement>();
        }
    }
}
