using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>The site's users and groups, loaded when the context mounts its web.</summary>
        private SPPrincipalManager _userInfoListContainer;

        private sealed partial class SPPrincipalManager
        {
            /// <summary>Reads the site's id and path, then every user and group; false on failure.</summary>
            public Task<bool> MountAsync() => InitializeAsync();

            /// <summary>
            /// Finds the principal named by value in the way queryType says (Auto: login name,
            /// name, e-mail or title). A login name not yet in the cache is ensured on the site.
            /// </summary>
            public SPUserQueryResult QueryUserID(string value, SPUserQueryType queryType)
            {
                IEnumerable<SPPrincipalCache> principals;
                switch (queryType)
                {
                    case SPUserQueryType.LoginName:
                        principals = _allPrincipalsCache.Values.Where(p => string.Equals(p.LoginName, value, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case SPUserQueryType.DisplayName:
                        principals = _allPrincipalsCache.Values.Where(p => string.Equals(p.Title, value, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case SPUserQueryType.EmailAddress:
                        principals = _allPrincipalsCache.Values.Where(p => string.Equals(p.Email, value, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    case SPUserQueryType.TrimmedLoginName:
                        principals = _allPrincipalsCache.Values.Where(p => string.Equals(p.TrimmedLoginName, value, StringComparison.InvariantCultureIgnoreCase));
                        break;
                    default:
                        principals = _allPrincipalsCache.Values.Where(p => p.Compare(value));
                        break;
                }

                SPUserQueryResult result = ToUserQueryResult(principals.ToList());
                if (result.Status == SPUserQueryResultStatus.NotFound &&
                    (queryType == SPUserQueryType.Auto || queryType == SPUserQueryType.LoginName))
                {
                    return EnsureUser(value);
                }
                return result;
            }
        }
    }
}
