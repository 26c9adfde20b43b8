using Pelvera.DocKIT.Core.Azure;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>Replicates a source web's structure, settings and permissions into a target web.</summary>
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>The job this replicator works for: its target, reports, audit and cancel.</summary>
        private readonly CMPackageCloudStorageClient _storageClient;
        /// <summary>The target's subsites waiting to be deleted, most recently found first.</summary>
        private readonly System.Collections.Concurrent.ConcurrentStack<SubSiteInfo> bks = new System.Collections.Concurrent.ConcurrentStack<SubSiteInfo>();

        public SPOnlineSiteReplicator(CMPackageCloudStorageClient storageClient)
        {
            _storageClient = storageClient;
        }
    }
}
