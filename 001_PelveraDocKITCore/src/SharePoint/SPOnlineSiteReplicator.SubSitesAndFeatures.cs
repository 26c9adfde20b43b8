/*
 * Discovers a site's subsites from an XML web service response, queues them on the shared
 * _subSites stack, and later deletes them through REST calls on the target context, auditing each
 * deletion. LoadSubSitesAsync fills the stack depth first and DeleteSubSitesAsync drains it, so
 * deletion only acts on what discovery has already pushed. DeployDependentFeaturesAsync activates
 * feature dependencies recursively on a target path, using the shared _targetFeatureIds set to
 * skip features already active. A small helper completes after a one-millisecond delay.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;
using static Pelvera.DocKIT.Core.Azure.CMPackageCloudStorageClient;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Reads the subsites of siteUrl from a web service response and queues each one on _subSites,
        /// then recurses into it through itself. A subsite is pushed before its own children are
        /// visited, so children sit above their parent on the stack.
        /// </summary>
        private async Task LoadSubSitesAsync(SPOnlineClaimsContext context, string siteUrl)
        {
            // Any failure fetching or selecting the list is logged and swallowed, so that branch
            // simply ends; subsites pushed before the failure stay queued.
            try
            {
                // The request address is siteUrl with a resource suffix appended.
                XPathDocument doc = await context.GetDocumentAsync(siteUrl + global::Pelvera.DocKIT.UX.View.Strings.sp2010IsPublishingWSPSpecs, true);
                XPathNodeIterator it1;
                it1 = doc.CreateNavigator().Select(global::Pelvera.DocKIT.UX.View.Strings.sp2010IsPublishingFeatureList,
                                                    SPOnlineClaimsContext.DefaultNamespaces);

                // An empty selection means no subsites, so nothing is pushed and this level of the
                // recursion ends.
                if (it1.Count > 0)
                {
                    while (it1.MoveNext())
                    {
                        // Each node has its own try, so one bad entry is logged and skipped while
                        // its siblings are still read. SelectSingleNode returns null when a node
                        // is missing, so reading Value then throws into the catch below.
                        try
                        {
                            var nav = it1.Current;
                            var title = nav.SelectSingleNode(global::Pelvera.DocKIT.UX.View.Strings.sp2010Title, SPOnlineClaimsContext.DefaultNamespaces).Value;
                            var id = nav.SelectSingleNode(global::Pelvera.DocKIT.UX.View.Strings.sp2010Id, SPOnlineClaimsContext.DefaultNamespaces).Value;
                            var url = nav.SelectSingleNode(global::Pelvera.DocKIT.UX.View.Strings.sp2010Url, SPOnlineClaimsContext.DefaultNamespaces).Value;
                            // All three values are read before anything is pushed, so a node that
                            // fails to read leaves no partial entry on the stack.
                            var siteInfo = new SubSiteInfo();
                            siteInfo.URL = url;
                            siteInfo.Id = id;
                            siteInfo.Title = title;
                            // The parent is pushed before recursing. For site A with child B, A is
                            // pushed, then B, so B is on top and is popped and deleted first.
                            _subSites.Push(siteInfo);
                            // The child's Url becomes the next siteUrl. Errors inside that call
                            // are mostly caught at its own outer try, so they rarely reach the
                            // catch here.
                            await LoadSubSitesAsync(context, url);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, global::Pelvera.DocKIT.UX.View.Strings.deletingSubSite, global::Pelvera.DocKIT.UX.View.Strings.sp2010GetSiteCollectionUrl,
                                     ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, global::Pelvera.DocKIT.UX.View.Strings.deletingSubSite, global::Pelvera.DocKIT.UX.View.Strings.sp2010GetSiteUrlFromList,
                         ex.Message);
            }
        }

        /// <summary>
        /// Pops queued subsites and deletes them one by one, writing an audit entry for each
        /// success. Because _subSites is a stack, the most recently pushed subsites go first, so children
        /// are deleted before the parents that were pushed ahead of them.
        /// </summary>
        protected async Task<DeleteSubSiteResult> DeleteSubSitesAsync()
        {
            // Starts as a success, so an empty stack returns Result true and Status Success
            // without sending any request.
            var deleteSubSiteResult = new DeleteSubSiteResult();
            deleteSubSiteResult.Result = true;
                deleteSubSiteResult.Status = DeletionState.Success;
            // Captured once and used for every delete request and for the digest caching below.
            var targetContext = _storageClient.TargetContext;
            try
            {
                while (_subSites.Count > 0)
                {
                    SubSiteInfo siteInfo = null;
                    // If TryPop yields nothing, the loop just checks Count again.
                    if (_subSites.TryPop(out siteInfo))
                    {
                        // The subsite URL is formatted into the delete endpoint template.
                        var deleteSubSiteUrl = string.Format(global::Pelvera.DocKIT.UX.View.Strings.sp2010DeleteWebEndpoint, siteInfo.URL);
                        // Sent with an empty body. Each response is disposed before the next
                        // subsite is popped.
                        using (var response = await RestApiHelper.DeleteContentRequestAsync(string.Empty,
                            deleteSubSiteUrl, targetContext))
                        {
                            if (!response.IsSuccessStatusCode)
                            {
                                deleteSubSiteResult.Result = false;
                                deleteSubSiteResult.SiteInfo = siteInfo;
                                deleteSubSiteResult.Status = DeletionState.Failed;
                                var errorMessage = await _storageClient.TargetContext.GetMessage(response);
                                deleteSubSiteResult.Remarks = errorMessage;
                                // Stops at the first failed deletion, and SiteInfo names that
                                // subsite. Entries still on _subSites stay queued, and the earlier
                                // deletions in this call have already been audited.
                                return deleteSubSiteResult;
                            }
                            else
                            {
                                targetContext.CacheFormDigestIfAvailable(response);
                                // siteInfo.Id is parsed as a Guid here. Text that is not a GUID
                                // throws, which ends the loop through the catch below after that
                                // site was already deleted.
                                await _storageClient._replicatorAudit.RegisterAsync(new AuditInformation
                                {
                                    WebId = new Guid(siteInfo.Id),
                                    ListId = Guid.Empty,
                                    SourceUrl = string.Empty,
                                    TargetUrl = siteInfo.URL,
                                    Action = global::Pelvera.DocKIT.UX.View.Strings.auditSubSiteDeleted,
                                    Object = siteInfo.Title,
                                    Status = global::Pelvera.DocKIT.UX.View.Strings.auditCompleted,
                                    Remarks = global::Pelvera.DocKIT.UX.View.Strings.auditSubSiteHasBeenDeleted,
                                    Category = global::Pelvera.DocKIT.UX.View.Strings.auditCategorySite
                                });
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only Result and Remarks change on this path. Status keeps its earlier value and
                // SiteInfo stays unset.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, global::Pelvera.DocKIT.UX.View.Strings.deletingSubSite, global::Pelvera.DocKIT.UX.View.Strings.deleteSubSiteFailedMessage,
                         ex.Message);
                deleteSubSiteResult.Result = false;
                deleteSubSiteResult.Remarks = ex.Message;
            }
            return deleteSubSiteResult;
        }

        /// <summary>
        /// Turns on, depth first, every feature that featureInfo depends on, and returns the ids
        /// that could not be turned on. An empty list means every dependency is active or was
        /// already in _targetFeatureIds.
        /// </summary>
        private async Task<List<string>> DeployDependentFeaturesAsync(FeatureInfo featureInfo, string targetPath, SPFeatureReader reader)
        {
            // Ids that could not be activated, from this level or reported by nested calls.
            // Contains checks keep each id listed once.
            List<string> resulted_dependencies = new List<string>();
            foreach (string featureId in featureInfo.Dependencies)
            {
                // Already active dependencies are skipped, compared ignoring case, so "ABC"
                // matches "abc".
                if (_targetFeatureIds.Contains(featureId, System.StringComparer.InvariantCultureIgnoreCase)) continue;
                try
                {
                    // If the reader throws for this id, the catch logs it and reports featureId as
                    // unresolved.
                    FeatureInfo depfeaturelist = reader.TryGetDependentFeatures(featureId);

                    var depfeatures = new List<string>();

                    // Dependencies are handled before the feature itself. For A needing B needing
                    // C, C is activated first, then B.
                    if (depfeaturelist.Dependencies.Count() > 0)
                    {
                        depfeatures = await DeployDependentFeaturesAsync(depfeaturelist, targetPath, reader);
                    }

                    // B is only attempted when its own dependencies all resolved. Otherwise their
                    // failed ids are passed up in its place, and B itself is neither attempted nor
                    // listed.
                    if (depfeatures.Count() == 0)
                    {
                        string strUrl = string.Empty;
                        // IsSite picks the site or web endpoint template. Both are formatted with
                        // targetPath and the dependency's Id.
                        if (depfeaturelist.IsSite) // Site level features
                        {
                            strUrl = string.Format(global::Pelvera.DocKIT.UX.View.Strings.sp2010EnsureSiteFeatureEndpoint, targetPath, depfeaturelist.Id);
                        }
                        else // Web level features
                        {
                            strUrl = string.Format(global::Pelvera.DocKIT.UX.View.Strings.sp2010EnsureWebFeatureEndpoint, targetPath, depfeaturelist.Id);
                        }
                        using(var result = await RestApiHelper.CreateContentRequestAsync(string.Empty, strUrl))
                        {
                            if (result.IsSuccessStatusCode)
                            {
                                _storageClient.TargetContext.CacheFormDigestIfAvailable(result);
                                // Recording the id makes later checks in this call, sibling
                                // recursions and later calls skip it, so a shared dependency is
                                // activated only once.
                                _targetFeatureIds.Add(depfeaturelist.Id);
                            }
                            else
                            {
                                // A failed id is recorded once. Only a 500 response has its server
                                // message fetched and logged; other failure codes are just listed.
                                if (!resulted_dependencies.Contains(depfeaturelist.Id))
                                {
                                    resulted_dependencies.Add(depfeaturelist.Id);
                                    if (result.StatusCode == HttpStatusCode.InternalServerError)
                                    {
                                        var reqMessage = await _storageClient.TargetContext.GetMessage(result);
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, global::Pelvera.DocKIT.UX.View.Strings.deletingSubSite, global::Pelvera.DocKIT.UX.View.Strings.sp2010DeployFeaturesTargetWebFailedMessage,
                                                 depfeaturelist.Id, depfeaturelist.DisplayName, reqMessage);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Passes nested failures up without duplicating ids already collected.
                        foreach (string dependency in depfeatures)
                        {
                            if (!resulted_dependencies.Contains(dependency))
                            {
                                resulted_dependencies.Add(dependency);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, global::Pelvera.DocKIT.UX.View.Strings.deletingSubSite, global::Pelvera.DocKIT.UX.View.Strings.sp2010DeployFeaturesTargetWebFailedMessage, featureId, ex.Message);
                    if (!resulted_dependencies.Contains(featureId))
                    {
                        resulted_dependencies.Add(featureId);
                    }
                }
            }
            // An empty list means every dependency was active or was activated here.
            return resulted_dependencies;
        }

        /// <summary>
        /// Yields through a one-millisecond delay and always completes with true.
        /// </summary>
        private async Task<bool> WaitAsync()
        {
            await Task.Delay(1);
            return true;
        }
    }
}
