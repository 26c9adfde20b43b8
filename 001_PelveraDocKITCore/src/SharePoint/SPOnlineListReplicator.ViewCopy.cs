using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>The list state under the names the view copy and list field steps read it.</summary>
    public partial class SPOnlineListReplicator
    {
        /// <summary>The progress of the step under way, as its cancel path leaves it.</summary>
        private readonly CMPackageCloudUploadProgressReport progressReport = new CMPackageCloudUploadProgressReport();

        /// <summary>The audit record of the last view copied.</summary>
        private CMPackageCloudStorageClient.AuditInformation auditLogInfo;

        private List<string> _targetViewTitles;

        private ISPListInfo list => _sourceList;

        private string targetListID => _listid;

        private string targetListId
        {
            get => _listid;
            set => _listid = value;
        }

        private string targetListName
        {
            get => _listTitle;
            set => _listTitle = value;
        }


        /// <summary>The absolute address of the target list's web, as the list copy step found it.</summary>
        private string targetListPath;

        private string sourceWebId;

        /// <summary>The target web, as the list copy and security steps read it.</summary>
        private SPWebCache webInformation => targetWeb;

        private string sourcePath => _contextUrl;

        private string targetPath => targetWeb.Url;

        private string targetWebUrl => targetWeb.Url;

        private string sourceWebUrl => _sourceList.ParentWeb.Url;

        /// <summary>The REST address of the target list.</summary>
        private string requestUri => string.Format("{0}/_api/web/lists('{1}')", targetWeb.Url, _listid);

        /// <summary>The target list as cached for the job, or null.</summary>
        private SPListCache targetListCache => _storageClient._allListsCache.TryGetValue(new Guid(_listid), out SPListCache cache) ? cache : null;

        private SPListCache TargetListCache => targetListCache;

        /// <summary>The titles of the target list's views, read once.</summary>
        private List<string> viewCollection
        {
            get
            {
                if (_targetViewTitles == null)
                {
                    using (ClientContext ctx = _storageClient.TargetContext.CreateClientContext(targetWeb.Url))
                    {
                        ViewCollection views = ctx.Web.Lists.GetById(new Guid(_listid)).Views;
                        ctx.Load(views);
                        ctx.ExecuteQuery();
                        _targetViewTitles = views.Select(v => v.Title).ToList();
                    }
                }
                return _targetViewTitles;
            }
        }
    }
}
