using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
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
        public SPOnlineClaimsContext TargetContext => _context;

        /// <summary>The source site's connection; null for a file share job.</summary>
        public SPClaimsContext SourceContext => _sourceContext;

        /// <summary>The target lists met so far, by target list id.</summary>
        internal readonly ConcurrentDictionary<Guid, SPListCache> _allListsCache = new ConcurrentDictionary<Guid, SPListCache>();

        /// <summary>The target list each replicated source list became, by source list id.</summary>
        internal readonly ConcurrentDictionary<Guid, SPListCache> _mappedSourceTargetListsCache = new ConcurrentDictionary<Guid, SPListCache>();

        /// <summary>The target webs this job created.</summary>
        internal readonly List<Guid> _newWebs = new List<Guid>();

        /// <summary>The default pages of the replicated webs, whose web parts follow the webs.</summary>
        internal readonly List<WebPartManager> _defaultPageWebparts = new List<WebPartManager>();

        private JObject _exclusions;

        /// <summary>
        /// False for a site or web feature that the project's exclusion list (ExcludeIncludeList.json,
        /// an object whose "Features" array names the features left out) excludes; true otherwise.
        /// </summary>
        internal bool CanAllowSiteORWebFeature(string featureId) => !IsExcluded("Features", featureId);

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
