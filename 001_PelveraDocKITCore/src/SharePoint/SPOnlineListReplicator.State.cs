using System.Collections.Generic;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>Replicates one source list, its fields, views, folders, alerts and permissions into a target web.</summary>
    public partial class SPOnlineListReplicator
    {
        /// <summary>The job this replicator works for: its target, reports, audit and cancel.</summary>
        private readonly CMPackageCloudStorageClient _storageClient;
        /// <summary>The target web the list is replicated into.</summary>
        private readonly SPWebCache targetWeb;
        /// <summary>The source site the list comes from.</summary>
        private readonly string _contextUrl;
        /// <summary>The target list: its id, title and server-relative address.</summary>
        private string _listid;
        private string _listTitle;
        private string bja;
        /// <summary>The source list being replicated.</summary>
        private readonly ISPListInfo _sourceList;
        /// <summary>What went wrong or was left out for this list, for its audit record.</summary>
        private string _remarks = string.Empty;
        /// <summary>The site fields created on the target, searched by later lookups.</summary>
        private readonly List<SiteFieldNode> bir = new List<SiteFieldNode>();
        /// <summary>The target's open term sets, read once.</summary>
        private List<TaxonomyDetails> bit;

        public SPOnlineListReplicator(CMPackageCloudStorageClient storageClient, SPWebCache targetWeb, string contextUrl, ISPListInfo sourceList, string listId, string listTitle, string listUrl)
        {
            _storageClient = storageClient;
            _sourceList = sourceList;
            this.targetWeb = targetWeb;
            _contextUrl = contextUrl;
            _listid = listId;
            _listTitle = listTitle;
            bja = listUrl;
        }
    }
}
