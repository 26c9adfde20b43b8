using System;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Newtonsoft.Json;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>The list step's parts, as MirrorSchema names them.</summary>
    public partial class SPOnlineListReplicator
    {
        private Task MirrorFields(ISPListInfo list) => ReplicateListAsync(list);

        private Task MirrorViews() => ReplicateLists();

        private Task MirrorListPermissions(ISPListInfo list, string targetPath) => MigrateListPermissionAsync(list, targetPath);

        /// <summary>A 2007 source's list permissions come through the agent, as the list is given them again.</summary>
        private Task MirrorSPMOSSListPermissions(ISPListInfo list, string targetPath) => CreateList(list, targetPath);

        /// <summary>The target list is found or created unless this replicator already works on one.</summary>
        private async Task CreateListIfNotExists(SPWebInfo sourceWeb, string targetPath)
        {
            if (string.IsNullOrEmpty(_listid))
                await MirrorList(_sourceList, targetPath, targetPath);
        }

        private Task<SPListCache> ReplicateListsToCache(Guid targetListId) => LookupListCache(targetListId);

        /// <summary>
        /// Finds the source list's namesake on the target web, or creates it from the source's
        /// settings; a list the entity's option says to delete and create is made afresh. The
        /// replicator then works on that target list.
        /// </summary>
        private async Task<ReplicationResult> MirrorList(ISPListInfo list, string targetPath, string targetWebUrl)
        {
            var result = new ReplicationResult();
            Guid existing = Guid.Empty;
            using (var ctx = _storageClient.TargetContext.CreateClientContext(targetWebUrl))
            {
                ctx.Load(ctx.Web.Lists);
                await ctx.ExecuteQueryAsync();
                var found = ctx.Web.Lists.FirstOrDefault(l => string.Equals(l.Title, list.Title, StringComparison.OrdinalIgnoreCase));
                if (found != null && _entityResult?.ListOptions.MigrationOption == ListMigrationOption.DeleteAndCreate)
                {
                    found.DeleteObject();
                    await ctx.ExecuteQueryAsync();
                    found = null;
                }
                if (found != null)
                    existing = found.Id;
            }

            if (existing != Guid.Empty)
            {
                _parentContainer = await LookupListCache(existing);
            }
            else
            {
                var created = await CreateTargetListAsync(list, new LibraryCreationInformation { TargetSiteUrl = targetWebUrl, TargetListEntityName = list.Title, TargetListTemplateId = list.BaseTemplate });
                result.Remarks = created.Item3;
                if (!created.Item1 || created.Item2 == Guid.Empty)
                    return result;
                existing = created.Item2;
            }

            var target = _parentContainer ?? await LookupListCache(existing);
            if (target == null)
                return result;
            _listid = existing.ToString();
            _storageClient._mappedSourceTargetListsCache[list.Id] = target;
            _listTitle = target.Title;
            targetListUrl = target.ServerRelativeUrl;
            result.Result = true;
            result.StatusMessage = ReplicationState.Complete;
            return result;
        }

        /// <summary>
        /// The source list's content types that the target web has are added to the target list,
        /// whose content types are switched on first.
        /// </summary>
        private async Task MirrorListContentTypes(ISPListInfo list)
        {
            using (var ctx = _storageClient.TargetContext.CreateClientContext(targetWeb.Url))
            {
                var target = ctx.Web.Lists.GetById(new Guid(_listid));
                ctx.Load(ctx.Web.ContentTypes);
                ctx.Load(target.ContentTypes);
                await ctx.ExecuteQueryAsync();
                target.ContentTypesEnabled = true;
                target.Update();
                await list.GetListContentTypesAsync(contentType =>
                {
                    var available = ctx.Web.ContentTypes.FirstOrDefault(c => c.Name == contentType.Name);
                    if (available != null && !target.ContentTypes.Any(c => c.Name == contentType.Name))
                        target.ContentTypes.AddExistingContentType(available);
                    return Task.CompletedTask;
                }, _storageClient.Token);
                await ctx.ExecuteQueryAsync();
            }
        }
    }
}
