using System.Collections.Generic;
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

        /// <summary>The id and address of the target web this replicator created or found.</summary>
        private string _newWebEntityValue;
        private string _newWebTargetUrl;
        /// <summary>What went wrong while the web was replicated, for its report.</summary>
        private string _exceptionInfo = string.Empty;
        /// <summary>The features active on the target web, and those activated since.</summary>
        private readonly List<string> vfvWGZ = new List<string>();

        /// <summary>True for a web whose target entity keeps no name of its own.</summary>
        public bool IsSpecialWebs { get; set; }

        public SPOnlineSiteReplicator(CMPackageCloudStorageClient storageClient)
        {
            _storageClient = storageClient;
        }
    }
}
