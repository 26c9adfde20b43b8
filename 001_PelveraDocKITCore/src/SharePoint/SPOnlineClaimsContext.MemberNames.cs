using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Net;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.SharePoint
{
    // Members the context's files read under more than one name, joined to the one that holds them.
    public partial class SPOnlineClaimsContext
    {
        /// <summary>The role definitions of the context's web.</summary>
        internal Task<List<SPWebCache.SPRoleCache>> GetRolesAsync() => Web.RoleDefinitions;

        /// <summary>Cookie headers of the sites signed in to, by site url.</summary>
        private static readonly Dictionary<string, string> CookieHeaders = new Dictionary<string, string>();

        /// <summary>The name of the request-verification cookie of each site, by site url.</summary>
        private static readonly Dictionary<string, string> _cookieNames = new Dictionary<string, string>();

        /// <summary>Whether requests say that forms sign-in is accepted.</summary>
        public bool IncludeFormsAuthHeaders { get; set; }

        private bool _includeFormsAuthHeaders
        {
            get { return IncludeFormsAuthHeaders; }
            set { IncludeFormsAuthHeaders = value; }
        }

        /// <summary>The version the server reported when the context signed in.</summary>
        private string _onlineVersion;

        /// <summary>The sign-in cookie header shared with child contexts.</summary>
        public string FedAuth { get; set; }

        public string XsrfCookieName { get; set; }

        private ConcurrentQueue<FormDigestCache> _caches => _formDigestCache;

        private void IntializeCleintContext(string version, SPOnlineClaimsContext context)
        {
            SetVersionFamily(version ?? string.Empty, context);
        }

        private Task EnsureSPOnlineClaimsContext() => CompleteInitialization();

        /// <summary>The server-relative url of the web at url, read without signing in again.</summary>
        private static Task<string> GetUnauthUrlAsync(string url, CookieContainer container) => GetWebRelativeUrl(url, container);

        private void TraceWebAddressHasChanged()
        {
            LogService.ActiveLogWriter.WriteLine(Guid.Empty, nameof(SPOnlineClaimsContext), nameof(CompleteInitialization), BaseAddress.ToString(), _web.Url);
        }

        public sealed partial class FormDigestCache
        {
            /// <summary>When the digest was received.</summary>
            public DateTime Time => _timeStamp;

            /// <summary>The seconds the server gave the digest.</summary>
            public int? Timeout { get; set; }

            public override string ToString() => FormDigestValue;
        }

        public sealed partial class SpoUserInformation
        {
            public SpoUserInformation()
            {
            }

            public string DisplayName { get; set; }

            public string Title { get; set; }

            public string PersonalURL { get; set; }
        }

        public sealed partial class PersonalSiteInformation
        {
            public string PersonalSite => Url;
        }

        public sealed partial class SPPrincipalCache
        {
            public SPPrincipalCache(int id, string loginName, string title, SPPrincipalType type)
            {
                ID = id;
                LoginName = loginName;
                Name = loginName;
                Title = title;
                Type = type;
                Email = string.Empty;
                TrimmedLoginName = string.IsNullOrEmpty(loginName) ? string.Empty : GetTrimmedLoginName(loginName);
            }

            public int Id => ID;
        }
    }
}
