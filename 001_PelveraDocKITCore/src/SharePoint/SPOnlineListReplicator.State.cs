using System;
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
        private string _contextUrl;
        /// <summary>The target list: its id, title and server-relative address.</summary>
        private string _listid;
        private string _listTitle;
        private string targetListUrl;
        /// <summary>The source list being replicated.</summary>
        private ISPListInfo _sourceList;
        /// <summary>The target the list step was given.</summary>
        private string _targetPath;
        /// <summary>The target list as it stood before this replication; null when it was created.</summary>
        private SPListCache _parentContainer;
        /// <summary>The batch file entity the list comes from: its list options.</summary>
        internal CMPackageCloudImportEntity _entityResult;
        /// <summary>What went wrong or was left out for this list, for its audit record.</summary>
        private string _remarks = string.Empty;
        /// <summary>Why the last column was not created, for its skip audit.</summary>
        private string operationError = string.Empty;
        /// <summary>The site fields created on the target, searched by later lookups.</summary>
        private readonly List<SiteFieldNode> _siteFields = new List<SiteFieldNode>();
        /// <summary>The target's open term sets, read once.</summary>
        private List<TaxonomyDetails> _targetTermSets;
        /// <summary>The site replicator whose web this replicator creates site columns for: lookup site columns wait on it for a later pass.</summary>
        internal SPOnlineSiteReplicator _replicateRequest;

        /// <summary>The source context, whose queries the view and folder checks run.</summary>
        private SPClaimsContext _sourceSPClaimscontext => _storageClient.SourceContext;

        /// <summary>The id of the target web.</summary>
        private string _webId => targetWeb.ID.ToString();

        public SPOnlineListReplicator(CMPackageCloudStorageClient storageClient, SPWebCache targetWeb, string contextUrl, ISPListInfo sourceList, string listId, string listTitle, string listUrl)
        {
            _storageClient = storageClient;
            _sourceList = sourceList;
            this.targetWeb = targetWeb;
            _contextUrl = contextUrl;
            _listid = listId;
            _listTitle = listTitle;
            targetListUrl = listUrl;
        }
    }
}
