using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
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
