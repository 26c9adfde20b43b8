using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Principal = Microsoft.SharePoint.Client.Principal;
using PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType;
using Newtonsoft.Json.Linq;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>What the site and list replicators read from the job they work for.</summary>
    public partial class CMPackageCloudStorageClient
    {
        /// <summary>The job's statistics, which the replicators count into and report.</summary>
        internal CMPackageCloudUploadStatisticsReport _statisticsReport => _statistics;

        /// <summary>The target site's connection.</summary>
        public SPOnlineClaimsContext TargetContext { get => _context; set => _context = value; }

        /// <summary>The source site's connection; null for a file share job.</summary>
        public SPClaimsContext SourceContext => _sourceContext;

        /// <summary>The target lists met so far, by target list id.</summary>
        internal readonly ConcurrentDictionary<Guid, SPListCache> _allListsCache = new ConcurrentDictionary<Guid, SPListCache>();

        /// <summary>Forgets a target list, so that it is read again when next met.</summary>
        internal void RemoveListCache(Guid targetListId) => _allListsCache.TryRemove(targetListId, out _);

        /// <summary>The target list each replicated source list became, by source list id.</summary>
        internal readonly ConcurrentDictionary<Guid, SPListCache> _mappedSourceTargetListsCache = new ConcurrentDictionary<Guid, SPListCache>();

        /// <summary>The target webs this job created.</summary>
        internal readonly List<Guid> _newWebs = new List<Guid>();

        /// <summary>The default pages of the replicated webs, whose web parts follow the webs.</summary>
        internal readonly List<WebPartManager> _defaultPageWebparts = new List<WebPartManager>();

        private UserMappingSettings _userMapping;

        /// <summary>
        /// Finds the target principal a source principal maps to: the project's user mapping names
        /// it first; without a rule a full mapping keeps the source name. A group is looked up among
        /// the target's principals, a user is ensured on the target web.
        /// </summary>
        internal Task<MappedPrincipalCache> TryGetMappedPrincipal(Principal principal, SPWebCache targetWeb, string targetPath, MappingScope scope) =>
            TryGetMappedPrincipal(principal.LoginName, principal.Title, principal.PrincipalType == PrincipalType.SharePointGroup, targetWeb, scope);

        internal Task<MappedPrincipalCache> TryGetMappedPrincipal(ISPPrincipal principal, SPWebCache targetWeb, string targetPath, MappingScope scope) =>
            TryGetMappedPrincipal(principal.LoginName, principal.Name, principal.PrincipalType == Pelvera.DocKIT.Utilities.PrincipalType.SharePointGroup, targetWeb, scope);

        private async Task<MappedPrincipalCache> TryGetMappedPrincipal(string loginName, string title, bool isGroup, SPWebCache targetWeb, MappingScope scope)
        {
            var mapped = new MappedPrincipalCache { MappedUserTitleOrName = string.IsNullOrEmpty(title) ? loginName : title, State = MappedPrincipalCacheState.NotMapped };
            if (_userMapping == null)
            {
                string file = _project.UserMappingFile;
                _userMapping = File.Exists(file) ? await UserMappingSettings.LoadAsync(file) : new UserMappingSettings();
            }
            string source = isGroup ? title : loginName;
            string target = _userMapping.UserMappingItems.FirstOrDefault(m => string.Equals(m.Source, source, StringComparison.InvariantCultureIgnoreCase))?.Target;
            if (string.IsNullOrEmpty(target) && scope == MappingScope.FullMapping)
                target = source;
            if (string.IsNullOrEmpty(target))
                return mapped;
            mapped.MappedUserTitleOrName = target;
            mapped.PrincipalCache = isGroup
                ? TargetContext._allPrincipalsCache?.Values.FirstOrDefault(p => p.Type == SPPrincipalType.SharePointGroup && p.Compare(target))
                : await RestApiHelper.EnsureUserAsync(target, targetWeb);
            mapped.State = mapped.PrincipalCache == null ? MappedPrincipalCacheState.NotFound : MappedPrincipalCacheState.Found;
            return mapped;
        }

        /// <summary>
        /// Ends a replication step. The step's audit and activity lines are appended to the job's
        /// logs as each is registered, so nothing is left waiting to be committed.
        /// </summary>
        internal Task CommitRegistryAsync(object entry = null) => Task.CompletedTask;

        /// <summary>The activity log the replicators write their progress reports into.</summary>
        internal ReplicatorAudit _tracker => _replicatorAudit;

        private JObject _exclusions;

        /// <summary>
        /// False for a site or web feature that the project's exclusion list (ExcludeIncludeList.json,
        /// an object whose "Features" array names the features left out) excludes; true otherwise.
        /// </summary>
        internal bool CanAllowSiteORWebFeature(string featureId) => !IsExcluded("Features", featureId);

        /// <summary>False for a list column that the project's exclusion list names under "Columns".</summary>
        internal bool CanAllowLisColumn(string columnName) => !IsExcluded("Columns", columnName);

        /// <summary>False for a list view that the project's exclusion list names under "Views".</summary>
        internal bool CanAllowLisView(string viewTitle) => !IsExcluded("Views", viewTitle);

        /// <summary>The target lists this job created.</summary>
        internal readonly List<Guid> _newLists = new List<Guid>();

        /// <summary>The form pages of the replicated lists, whose web parts follow the lists.</summary>
        internal readonly List<WebPartManager> _formPageWebparts = new List<WebPartManager>();

        /// <summary>The list views replicated so far, whose web parts follow the lists.</summary>
        internal readonly List<WebPartManager> _webPartDetails = new List<WebPartManager>();

        /// <summary>A name with each of the given pairs' first text replaced by its second, pair by pair.</summary>
        internal string FormReplaceChars(string name, params string[] pairs)
        {
            for (int i = 0; i + 1 < pairs.Length; i += 2)
                name = name.Replace(pairs[i], pairs[i + 1]);
            return name;
        }

        private bool IsExcluded(string kind, string name)
        {
            if (_exclusions == null)
            {
                string file = _project.ExclusionInclusionListFile;
                _exclusions = File.Exists(file) ? JObject.Parse(File.ReadAllText(file)) : new JObject();
            }
            return (_exclusions[kind] as JArray)?.Any(v => string.Equals((string)v, name, StringComparison.InvariantCultureIgnoreCase)) == true;
        }

        private PermissionMappingSetting _permissionMapping;

        /// <summary>
        /// The target permission level that the project's permission mapping gives a source
        /// level; a level the mapping does not name keeps its own name.
        /// </summary>
        internal string HasPermissionMapped(string sourceRights)
        {
            if (_permissionMapping == null)
            {
                string file = _project.PermissionMappingFile;
                _permissionMapping = File.Exists(file) ? Task.Run(() => PermissionMappingSetting.LoadAsync(file)).Result : new PermissionMappingSetting();
            }
            var mapping = _permissionMapping.PermissionMappingItems.FirstOrDefault(m => string.Equals(m.Source, sourceRights, StringComparison.InvariantCultureIgnoreCase));
            return string.IsNullOrEmpty(mapping?.Target) ? sourceRights : mapping.Target;
        }
    }
}
