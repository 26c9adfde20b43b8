using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Utilities.ListManagement;
using Pelvera.DocKIT.Utilities.VersionManagement;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using SPContentTypeCache = Pelvera.DocKIT.Core.SharePoint.SPContentTypeCache;
using ISoapWebRequestConfigurator = Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator;
using ViewManagement = Pelvera.DocKIT.Utilities.ViewManagement;
using Workflow = Pelvera.DocKIT.Utilities.WorkflowManagement.Workflow;
using SPWorkflow = Pelvera.DocKIT.Utilities.SPWorkflow;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// The reads the checks make on a site or list beyond the shared caches: features, content
    /// types, lists, views, versions, attachments and items, through the site's SOAP and REST services.
    /// </summary>
    internal static class SPCacheExtensions
    {
        private const string ListsService = "{0}/_vti_bin/Lists.asmx";
        private const string ViewsService = "{0}/_vti_bin/Views.asmx";
        private const string VersionsService = "{0}/_vti_bin/Versions.asmx";
        private const string WorkflowService = "{0}/_vti_bin/Workflow.asmx";
        private const string WorkflowNamespace = "http://schemas.microsoft.com/sharepoint/soap/workflow/";
        private const string WebContentTypesQuery = "{0}/_api/web/contenttypes?$select=Name,StringId,SchemaXml";
        private const string ListByTitleQuery = "{0}/_api/web/lists/getbytitle('{1}')?$select=Id";
        private const int ItemPageSize = 500;

        internal static Task GetActivatedSiteFeaturesAsync(this SPWebCache web, Func<string, Task> traversor, CancellationToken token)
        {
            return new SPFeatureCache().GetSiteFeatureAsync(web, SPFeatureCache.FeatureType.SiteFeature, traversor, token);
        }

        internal static Task GetActivatedWebFeaturesAsync(this SPWebCache web, Func<string, Task> traversor, CancellationToken token)
        {
            return new SPFeatureCache().GetSiteFeatureAsync(web, SPFeatureCache.FeatureType.WebFeature, traversor, token);
        }

        internal static async Task GetContentTypesAsync(this SPWebCache web, Func<SPContentTypeCache, Task> traversor, CancellationToken token)
        {
            var document = await web.Context.GetDocumentAsync(string.Format(WebContentTypesQuery, new Uri(web.Url).AbsolutePath.TrimEnd('/')), true);
            foreach (XPathNavigator contentType in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
            {
                if (token.IsCancellationRequested)
                    break;
                await traversor(new SPContentTypeCache(null, contentType));
            }
        }

        /// <summary>
        /// The list named by its id (as a lookup column keeps it) or by its title; null when the
        /// web holds no such list.
        /// </summary>
        internal static async Task<SPListCache> GetListAsync(this SPWebCache caller, SPWebCache web, string listIdOrTitle)
        {
            if (string.IsNullOrWhiteSpace(listIdOrTitle))
                return null;
            if (!Guid.TryParse(listIdOrTitle, out var listId))
            {
                var document = await web.Context.GetDocumentAsync(string.Format(ListByTitleQuery, new Uri(web.Url).AbsolutePath.TrimEnd('/'), listIdOrTitle.Replace("'", "''")), false);
                var id = document?.CreateNavigator().SelectSingleNode("//m:properties/d:Id", SPClaimsContext.DefaultNamespaces)?.Value;
                if (!Guid.TryParse(id, out listId))
                    return null;
            }
            var list = new SPListCache(web.Context, web, listId);
            await list.MountAsync();
            return list;
        }

        internal static async Task<List<SPViewCache>> GetListViewsAsync(this SPListCache caller, SPListCache list, SPClaimsContext context)
        {
            var views = new List<SPViewCache>();
            using (var service = new ViewManagement.Views((ISoapWebRequestConfigurator)context))
            {
                service.Url = string.Format(ViewsService, list.ParentWeb.Url.TrimEnd('/'));
                var result = await ViewSoapRequestHandler.GetViewCollectionAsync(service, list.ID.ToString("B"));
                // The collection names each view; its fields come with the view's own definition.
                foreach (var view in result.ChildNodes.OfType<XmlElement>())
                {
                    var cache = new SPViewCache(view);
                    cache.ViewFields = await ViewSoapRequestHandler.GetViewAsync(service, list.ID.ToString("B"), cache.Id);
                    views.Add(cache);
                }
            }
            return views;
        }

        /// <summary>
        /// The workflow associations of the list, as the Workflow service gives them for its root folder.
        /// </summary>
        internal static async Task<List<SPWorkflow>> GetListWorkflowAsync(this SPListCache caller, SPListCache list, SPClaimsContext context)
        {
            XmlNode result;
            using (var service = new Workflow())
            {
                ((ISoapWebRequestConfigurator)context).Configure(service);
                service.Url = string.Format(WorkflowService, list.ParentWeb.Url.TrimEnd('/'));
                result = await Task.Run(() => service.GetWorkflowDataForItem(list.AbsoluteUrl));
            }
            var names = new XmlNamespaceManager(result.OwnerDocument.NameTable);
            names.AddNamespace("wf", WorkflowNamespace);
            return result.SelectNodes("//wf:TemplateData/wf:WorkflowTemplates/wf:WorkflowTemplate", names).Cast<XmlNode>().Select(n => new SPWorkflow(n)).ToList();
        }

        /// <summary>
        /// Each version of the file at fileUrl, as the Versions service lists them; the current
        /// one carries "@" before its number.
        /// </summary>
        internal static async Task GetVersionAsync(this SPListCache caller, SPListCache list, string fileUrl, Func<SPListItemVersionInfo, Task> traversor, CancellationToken token)
        {
            XmlNode result;
            using (var service = new Versions((ISoapWebRequestConfigurator)list.Context))
            {
                service.Url = string.Format(VersionsService, list.ParentWeb.Url.TrimEnd('/'));
                result = await Task.Run(() => service.GetVersions(fileUrl), token);
            }
            foreach (var version in result.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "result"))
            {
                if (token.IsCancellationRequested)
                    break;
                var id = version.GetAttribute("version");
                long.TryParse(version.GetAttribute("size"), out var size);
                DateTime.TryParse(version.GetAttribute("created"), out var created);
                await traversor(new SPListItemVersionInfo(id, version.GetAttribute("url"), size, id.StartsWith("@"), created, version.GetAttribute("createdBy")));
            }
        }

        internal static async Task GetAttachmentAsync(this SPListCache list, string itemId, Func<string, Task> traversor, CancellationToken token)
        {
            XmlNode result;
            using (var service = new Lists((ISoapWebRequestConfigurator)list.Context))
            {
                service.Url = string.Format(ListsService, list.ParentWeb.Url.TrimEnd('/'));
                result = await Task.Run(() => service.GetAttachmentCollection(list.ID.ToString("B"), itemId), token);
            }
            foreach (var attachment in result.ChildNodes.OfType<XmlElement>())
            {
                if (token.IsCancellationRequested)
                    break;
                await traversor(attachment.InnerText);
            }
        }

        /// <summary>
        /// Every item and folder of the list, page by page, handed on one at a time.
        /// </summary>
        internal static async Task TraverseItemsSequentiallyAsync(this SPListCache caller, Func<SPListItemInfo, Task> traversor, SPListCache list, CancellationToken token)
        {
            var document = new XmlDocument();
            string position = null;
            using (var service = new Lists((ISoapWebRequestConfigurator)list.Context))
            {
                service.Url = string.Format(ListsService, list.ParentWeb.Url.TrimEnd('/'));
                do
                {
                    var options = document.CreateElement("QueryOptions");
                    var scope = document.CreateElement("ViewAttributes");
                    scope.SetAttribute("Scope", "RecursiveAll");
                    options.AppendChild(scope);
                    if (position != null)
                    {
                        var paging = document.CreateElement("Paging");
                        paging.SetAttribute("ListItemCollectionPositionNext", position);
                        options.AppendChild(paging);
                    }
                    var result = await Task.Run(() => service.GetListItems(list.ID.ToString("B"), null, null, null, ItemPageSize.ToString(), options, null), token);
                    var data = result.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == "data");
                    if (data == null)
                        break;
                    foreach (var row in data.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "row"))
                    {
                        if (token.IsCancellationRequested)
                            return;
                        await traversor(new SPListItemInfo(list, row));
                    }
                    position = data.GetAttribute("ListItemCollectionPositionNext");
                }
                while (!string.IsNullOrEmpty(position) && !token.IsCancellationRequested);
            }
        }
    }
}
