using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The explorer list's entry points: the connected site's lists and sub-sites (online through
    /// REST, on-premises through the web services), the tenant's users, the time zone of a site,
    /// and the item a breadcrumb entry leads back to.
    /// </summary>
    public partial class SharePointExplorerListViewModel
    {
        /// <summary>Shows the online site's sub-sites and lists, the site first.</summary>
        public async void LoadListAndSubSites(SPOnlineClaimsContext context, bool isRoot)
        {
            try
            {
                _currentOnlineContext = context;
                _sharePointExplorerViewModel._currentOnlineContext = context;
                // A context made from cookies alone has not read its web yet.
                SPWebCache web = context.Web ?? await context.GetWebAsync(context.BaseAddress.AbsoluteUri);
                WebUrl = web.Url;
                SharePointItemModel site = NewSiteItem(web.Title, web.Url, web.ServerRelativeUrl, web.ID);
                AddRootBreadCrumbItem(site, isRoot);
                await Load_SubSitesIteratively(site, web.Url, context, isRoot);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }

        /// <summary>Shows the on-premises site's sub-sites and lists, the site first.</summary>
        public async void LoadSPOnPremises()
        {
            try
            {
                SPClaimsContext context = _sharePointExplorerViewModel._spContextContainer._spContext;
                WebUrl = context.Web.Url;
                SharePointItemModel site = NewSiteItem(context.Web.Title, context.Web.Url, context.Web.ServerRelativeUrl, context.Web.ID);
                await AddWeb(context.Web, true);
                await PrepareBreadCrumb(context.Web.Url, site, true);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }

        /// <summary>Shows the tenant's users whose drives can be chosen.</summary>
        public async void LoadUsers(SPOnlineClaimsContext context)
        {
            try
            {
                _currentOnlineContext = context;
                _sharePointExplorerViewModel._currentOnlineContext = context;
                WebUrl = context.BaseAddress.AbsoluteUri;
                await PopulateOneDriveUsers(context);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }

        /// <summary>Reads the site's time zone and offers a mapping when no system zone matches it.</summary>
        public async Task GetWebTimeZone(string url, SPOnlineClaimsContext context)
        {
            try
            {
                SPWebCache web = await context.GetWebAsync(url);
                WebTimeZoneDescription = await web.WebTimeZoneDescription;
                CurrentWebTimeZoneDescription = WebTimeZoneDescription;
                if (!string.IsNullOrEmpty(CurrentWebTimeZoneDescription))
                {
                    SetTimeZoneValue(web);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }

        /// <summary>Shows the contents of the online item a breadcrumb entry stands for.</summary>
        public async void NavigateByBreadCrumb(SharePointItemModel item)
        {
            try
            {
                ClearItems();
                switch (item.ItemCategory)
                {
                    case SharePointItemCategory.Site:
                    case SharePointItemCategory.RootSite:
                    case SharePointItemCategory.SubSite:
                        WebUrl = item.SiteUrl;
                        ClearLastBreadCrumbChildren();
                        await LoadSubSitesAndLists(item.SiteUrl, _currentOnlineContext, false);
                        break;
                    case SharePointItemCategory.User:
                    case SharePointItemCategory.OneDrive:
                        FillUserPersonalSites(item);
                        break;
                    default:
                        await LoadDocumentsInList(item);
                        break;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }

        /// <summary>Shows the contents of the on-premises item a breadcrumb entry stands for.</summary>
        public async void LoadExistingOnPremisesItems(SharePointItemModel item)
        {
            try
            {
                ClearItems();
                if (item.ItemCategory == SharePointItemCategory.Site || item.ItemCategory == SharePointItemCategory.RootSite || item.ItemCategory == SharePointItemCategory.SubSite)
                {
                    WebUrl = item.SiteUrl;
                    ClearLastBreadCrumbChildren();
                    await PrepareBreadCrumb(item.SiteUrl, item, false);
                }
                else
                {
                    EnumerateListItems(item);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }

        private void ClearItems()
        {
            CancelToken.Cancel();
            CancelToken = new CancellationTokenSource();
            CancelTokenForLists = new CancellationTokenSource();
            CancelTokenForSubSite = new CancellationTokenSource();
            System.Windows.Application.Current.Dispatcher.Invoke(() => SharePointItems.Clear());
        }

        private static SharePointItemModel NewSiteItem(string title, string url, string serverRelativeUrl, Guid id)
        {
            return new SharePointItemModel
            {
                DisplayName = title,
                SiteUrl = url,
                ServerRelativeUrl = serverRelativeUrl,
                UniqID = id,
                ListGuid = id.ToString(),
                ItemCategory = SharePointItemCategory.RootSite
            };
        }

        /// <summary>The connected site heads the breadcrumb and its root list.</summary>
        private void AddRootBreadCrumbItem(SharePointItemModel site, bool isRoot)
        {
            var breadCrumbItem = NewBreadCrumbItem(site);
            breadCrumbItem.RootCategory = RootItemCategory.Root;
            BreadCrumbViewModel.Clear();
            BreadCrumbViewModel.SharePointBreadCrumbItems.Add(breadCrumbItem);
            BreadCrumbViewModel.CurrentBreadCrumbItem = breadCrumbItem;
            if (isRoot)
            {
                BreadCrumbViewModel.RootItems.Add(breadCrumbItem);
            }
        }

        private Task<XPathNodeIterator> GetSubSitesFromSharePoint(string url, SPOnlineClaimsContext context)
        {
            return SharePointExplorerQueries.GetSubSitesAsync(context, url);
        }

        private Task<XPathNodeIterator> GetListsFromSharePoint(string url, SPOnlineClaimsContext context)
        {
            return SharePointExplorerQueries.GetListsAsync(context, url);
        }

        /// <summary>Adds each sub-site of the REST answer to the list and under the last breadcrumb entry.</summary>
        private async Task ParseSubSiteIteratively(XPathNodeIterator iterator, bool isRoot, CancellationToken token, SPOnlineClaimsContext context)
        {
            Uri webUri = context.BaseAddress;
            foreach (XPathNavigator node in iterator)
            {
                if (token.IsCancellationRequested) break;
                string serverRelativeUrl = node.SelectSingleNode(CoreResHelper.DefaultCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                var item = new SharePointItemModel
                {
                    DisplayName = node.SelectSingleNode(CoreResHelper.TitleCAML, SPOnlineClaimsContext.DefaultNamespaces).Value,
                    UniqID = new Guid(node.SelectSingleNode(CoreResHelper.IdCAML, SPOnlineClaimsContext.DefaultNamespaces).Value),
                    ServerRelativeUrl = serverRelativeUrl,
                    SiteUrl = new Uri(webUri, serverRelativeUrl).AbsoluteUri,
                    ItemCategory = SharePointItemCategory.SubSite
                };
                item.ListGuid = item.UniqID.ToString();
                await AddExplorerItem(item, isRoot);
            }
        }

        /// <summary>Adds each list of the REST answer; the query leaves hidden lists out.</summary>
        private async Task ParseListsIterativelyForSPInstance(XPathNodeIterator iterator, string url, bool isRoot, CancellationToken token)
        {
            foreach (XPathNavigator node in iterator)
            {
                if (token.IsCancellationRequested) break;
                var item = new SharePointItemModel
                {
                    DisplayName = node.SelectSingleNode(CoreResHelper.TitleCAML, SPOnlineClaimsContext.DefaultNamespaces).Value,
                    ListGuid = node.SelectSingleNode(CoreResHelper.IdCAML, SPOnlineClaimsContext.DefaultNamespaces).Value,
                    ServerRelativeUrl = node.SelectSingleNode(CoreResHelper.RootFolder, SPOnlineClaimsContext.DefaultNamespaces)?.Value,
                    SiteUrl = url,
                    BaseTemplate = node.SelectSingleNode(CoreResHelper.ValueCAML, SPOnlineClaimsContext.DefaultNamespaces).Value,
                    ItemCount = node.SelectSingleNode(CoreResHelper.ItemCountInList, SPOnlineClaimsContext.DefaultNamespaces).Value,
                    ItemCategory = SharePointItemCategory.List
                };
                var modified = node.SelectSingleNode(CoreResHelper.LastModifiedDateTime, SPOnlineClaimsContext.DefaultNamespaces);
                if (modified != null)
                {
                    item.LastItemModifiedDate = XmlConvert.ToDateTime(modified.Value, XmlDateTimeSerializationMode.Local).ToString();
                }
                await AddExplorerItem(item, isRoot);
            }
        }

        /// <summary>A listed site or list becomes a row and a child of the last breadcrumb entry.</summary>
        private async Task AddExplorerItem(SharePointItemModel item, bool isRoot)
        {
            var breadCrumbItem = NewBreadCrumbItem(item);
            await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                SharePointItems.Add(item);
                BreadCrumbViewModel.SharePointBreadCrumbItems.LastOrDefault()?.ItemChildren.Add(breadCrumbItem);
                if (isRoot)
                {
                    BreadCrumbViewModel.RootItems.Add(breadCrumbItem);
                }
            }));
        }

        private static SharePointBreadCrumbTreeItemDataModel NewBreadCrumbItem(SharePointItemModel item)
        {
            return new SharePointBreadCrumbTreeItemDataModel
            {
                DisplayName = item.DisplayName,
                SiteUrl = item.SiteUrl,
                ServerRelativeUrl = item.ServerRelativeUrl,
                UniqID = item.UniqID,
                ListGuid = item.ListGuid,
                ItemCategory = item.ItemCategory,
                Icon = item.Icon,
                RootCategory = RootItemCategory.Other
            };
        }

        /// <summary>Files are shown, not opened; every other item can be gone into.</summary>
        private static bool IsNavigable(SharePointItemModel item)
        {
            return item.ItemCategory != SharePointItemCategory.File;
        }

        /// <summary>Stops the loads under way and empties the list before another place is shown.</summary>
        private Task BeginNavigationAsync()
        {
            return Task.Run(() => ClearItems());
        }

        /// <summary>The item becomes the breadcrumb's tail and the list shows what is in it.</summary>
        private async Task RefreshBreadCrumbAsync(SharePointItemModel item)
        {
            var breadCrumbItem = NewBreadCrumbItem(item);
            await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                BreadCrumbViewModel.SharePointBreadCrumbItems.Add(breadCrumbItem);
                BreadCrumbViewModel.CurrentBreadCrumbItem = breadCrumbItem;
            }));
            _sharePointExplorerViewModel.EnumurateCurrentSharePointItem(item);
        }

        /// <summary>The list's layout follows what it shows: sites and lists, or one list's files.</summary>
        private Task SwitchLocation()
        {
            _sharePointExplorerViewModel.LoadingMsg = string.Empty;
            return Task.CompletedTask;
        }
        /// <summary>A site's address joined with a path below its host, e.g. "https://host/sites/a" and "sites/a/Docs" as "https://host/sites/a/Docs".</summary>
        private static string BuildTargetUrl(string siteUrl, string serverRelativeUrl)
        {
            return new Uri(siteUrl).GetLeftPart(UriPartial.Authority) + "/" + (serverRelativeUrl ?? string.Empty).Trim('/');
        }

        /// <summary>The drive's path below its host, whether the item holds it as a path or a full address.</summary>
        private static string GetServerRelativeUrlWithoutSiteUrl(SharePointItemModel item)
        {
            string url = item.ServerRelativeUrl ?? string.Empty;
            return url.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) ? new Uri(url).AbsolutePath : url;
        }

        /// <summary>Empties the list while a user's drive is looked up.</summary>
        private void PrepareUserItemsLoading()
        {
            SharePointItems.Clear();
            _sharePointExplorerViewModel.LoadingMsg = DockLoc.GetLocResource(AllListEnumKeys.SP_Text_LoadingItems);
        }

        /// <summary>Empties the list before a list's or folder's files are loaded into it.</summary>
        private Task LoadItemsToImportItems(SharePointItemModel item)
        {
            WebUrl = item.SiteUrl;
            return System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() => FolderItems.Clear())).Task;
        }

        /// <summary>Hands the files and folders directly in a list's folder to the callback, as one batch.</summary>
        private async Task GetSharePointListItemsAsync(Func<System.Collections.Generic.List<Microsoft.SharePoint.Client.ListItem>, Task> callback, string siteUrl, string serverRelativeUrl, CancellationToken token)
        {
            using (var clientContext = _currentOnlineContext.CreateClientContext(siteUrl))
            {
                var list = clientContext.Web.GetList(serverRelativeUrl);
                var items = list.GetItems(new Microsoft.SharePoint.Client.CamlQuery { FolderServerRelativeUrl = serverRelativeUrl });
                clientContext.Load(items);
                await clientContext.ExecuteQueryAsync();
                if (!token.IsCancellationRequested)
                {
                    await callback(items.ToList());
                }
            }
        }

        /// <summary>The signed-in administrator becomes an administrator of the user's drive.</summary>
        private Task<bool> GrantSiteAdminPermission(SharePointItemModel item)
        {
            return Task.Run(() =>
            {
                string errorMessage;
                return !string.IsNullOrWhiteSpace(item.PersonalUrl) &&
                       _sharePointExplorerViewModel._spContextContainer._currentContext.Site.GrantSiteAdminAccess(item.PersonalUrl, out errorMessage);
            });
        }

        /// <summary>Keeps a user whose drive was opened, once.</summary>
        private Task AddOneDriveUser(OneDriveUsersModel user)
        {
            if (!MainViewModel.OneDriveUsers.Any(u => string.Equals(u.UserAccountName, user.UserAccountName, StringComparison.InvariantCultureIgnoreCase)))
            {
                MainViewModel.OneDriveUsers.Add(user);
            }
            return Task.CompletedTask;
        }

        /// <summary>For a root-level job the listed sites are the job's items: each is queued once as a target.</summary>
        private async Task Addsitestojobinrootlevelandlibrary()
        {
            if (MainViewModel._settings.MigrationJobType != Pelvera.DocKIT.Core.Settings.JobType.SPWORootMigrationJob) return;
            foreach (SharePointItemModel site in SharePointItems.Where(i => i.ItemCategory == SharePointItemCategory.Site).ToList())
            {
                if (!MainViewModel.ImportItems.Any(i => string.Equals(i.TargetPath, site.SiteUrl, StringComparison.InvariantCultureIgnoreCase)))
                {
                    await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        MainViewModel.ImportItems.Add(new Pelvera.DocKIT.UX.Model.ItemsToImportModel { FileName = site.DisplayName, TargetPath = site.SiteUrl, ItemCategory = SharePointItemCategory.Site, TargetItemCategory = SharePointItemCategory.Site })));
                }
            }
        }

        /// <summary>Keeps a list icon that finished downloading beside the others, named by the list's template.</summary>
        private void ListIcon_DownloadCompleted(object sender, EventArgs e)
        {
            SourceIconCache cache = _sourceIconCaches.FirstOrDefault(c => c._icon == sender);
            if (cache == null) return;
            SaveIcon(cache._icon, Pelvera.DocKIT.Core.Product.SourceIconFolderPath, cache._baseTemplate + HiddenStrings.awx.nif());
            _sourceIconCaches.Remove(cache);
        }

        /// <summary>Writes a downloaded icon as a PNG file into the folder; a failure is logged.</summary>
        private void SaveIcon(System.Windows.Media.Imaging.BitmapImage icon, string folder, string fileName)
        {
            try
            {
                System.IO.Directory.CreateDirectory(folder);
                var encoder = new System.Windows.Media.Imaging.PngBitmapEncoder();
                encoder.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(icon));
                using (var stream = System.IO.File.Create(System.IO.Path.Combine(folder, fileName)))
                {
                    encoder.Save(stream);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }
        /// <summary>
        /// Deletes a list (named by its title), a folder or a file from the site; true when the
        /// site took the delete.
        /// </summary>
        private async Task<bool> DeleteSharePointItems(SharePointItemModel item)
        {
            string resource = item.ItemCategory == SharePointItemCategory.List ? "lists/GetByTitle('{0}')"
                : item.ItemCategory == SharePointItemCategory.Folder ? "GetFolderByServerRelativeUrl('{0}')"
                : "GetFileByServerRelativeUrl('{0}')";
            string uri = item.SiteUrl.TrimEnd('/') + "/_api/web/" + string.Format(resource, item.ServerRelativeUrl.Replace("'", "''"));
            var request = new System.Net.Http.HttpRequestMessage(System.Net.Http.HttpMethod.Post, uri);
            request.Headers.Add(CommonConstants.HTTP_Header_FormDigest, (await _currentOnlineContext.GetContextInformationAsync()).FormDigestValue);
            request.Headers.Add(CommonConstants.HTTP_Header_RequestHmthod, "DELETE");
            request.Headers.Add("IF-MATCH", "*");
            using (var response = await _currentOnlineContext.SendAsync(request))
            {
                return response.IsSuccessStatusCode;
            }
        }
        /// <summary>
        /// Asks the site for a folder below the given parent and gives the answer's status, 200
        /// when the folder is there.
        /// </summary>
        private async Task<int> SetContainsOnlyFoldersProperty(string serverRelativeUrl, string parentUrl, string itemCategory)
        {
            string uri = string.Format("{0}/_api/web/GetFolderByServerRelativeUrl('{1}')", parentUrl.TrimEnd('/'), serverRelativeUrl.Replace("'", "''"));
            using (var response = await _currentOnlineContext.GetAsync(uri))
            {
                return (int)response.StatusCode;
            }
        }
    }
}
