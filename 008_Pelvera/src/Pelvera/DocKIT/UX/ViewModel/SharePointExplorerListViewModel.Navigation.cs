/*
 * Builds the contents of the SharePoint explorer list and its breadcrumb trail as the user moves
 * through sites, lists and folders, and reads a list's image path over the REST API.
 * NavigateToItem sets the breadcrumb tail icon, then starts navigation and refreshes the
 * breadcrumb for navigable items. AddListItemAsync turns each returned file or folder into a
 * SharePointItemModel in SharePointItems and also hangs folders under the last breadcrumb entry.
 * UpdateBreadCrumbItem fills a breadcrumb item's site URL, list GUID, UniqID and target URL from
 * the breadcrumb trail or the item itself, then adds it to the explorer cache.
 */
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Media.Imaging;
using System.Windows;
using System.Xml.XPath;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        /// <summary>
        /// Being async void, callers cannot await or observe failures, so every exception is caught
        /// and logged here.
        /// </summary>
        private async void NavigateToItem(SharePointItemModel item)
        {
            try
            {
                // The tail icon changes even when the item is not navigable.
                BreadCrumbViewModel.TailIcon = item.Icon;
                if (IsNavigable(item))
                {
                    // Navigation begins before the breadcrumb is refreshed, and only for items
                    // IsNavigable accepts.
                    await BeginNavigationAsync();
                    await RefreshBreadCrumbAsync(item);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "RefreshBreadCrumb", "Error Details: " + ex.StackTrace, new[] { ex.Message });
            }
            finally
            {
                // Runs on success, failure and non-navigable items alike, so the loading message
                // is always cleared.
                _sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
        }

        /// <summary>
        /// Files and folders get the same model fields; folders also become children of the current
        /// breadcrumb entry. LastItemModifiedDate is always left null here.
        /// </summary>
        private async Task AddListItemAsync(SPListItemInfo itemInfo, string listID, string siteUrl)
        {
            try
            {
                if (!itemInfo.IsFolder)
                {
                    string displayName = itemInfo.Title;
                    string relativeUrl = itemInfo.RelativeUrl;
                    string lastModifiedDate = null;
                    BitmapSource listIcon = null;
                    SharePointItemModel sharePointItem = new SharePointItemModel();
                    // The BitmapImage is built on the UI dispatcher, and awaiting the operation
                    // makes sure Icon is set before the model is added below.
                    await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        Uri iconUri = new Uri("pack://application:,,,/Images/File.png");
                        listIcon = new BitmapImage(iconUri);
                        sharePointItem.Icon = listIcon;
                    }), new object[0]);
                    sharePointItem.DisplayName = displayName;
                    sharePointItem.ListGuid = listID;
                    sharePointItem.SiteUrl = siteUrl;
                    sharePointItem.ServerRelativeUrl = relativeUrl;
                    sharePointItem.ItemCategory = SharePointItemCategory.File;
                    sharePointItem.LastItemModifiedDate = lastModifiedDate;
                    // Unlike the icon, this add happens on the calling thread rather than through
                    // the dispatcher.
                    SharePointItems.Add(sharePointItem);
                }
                else
                {
                    string displayName = itemInfo.Title;
                    string relativeUrl = itemInfo.RelativeUrl;
                    string lastModifiedDate = null;
                    // Folders named "Forms" in any case and with surrounding spaces, e.g. " forms
                    // ", are skipped entirely: no list entry and no breadcrumb child. A null Title
                    // throws here and is logged by the catch.
                    if (string.Equals(displayName.Trim(), "Forms", StringComparison.InvariantCultureIgnoreCase))
                    {
                        return;
                    }
                    BitmapSource listIcon = null;
                    SharePointItemModel sharePointItem = new SharePointItemModel();
                    await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        Uri iconUri = new Uri("pack://application:,,,/Images/Folder.png");
                        listIcon = new BitmapImage(iconUri);
                        sharePointItem.Icon = listIcon;
                    }), new object[0]);
                    sharePointItem.DisplayName = displayName;
                    sharePointItem.ListGuid = listID;
                    sharePointItem.SiteUrl = siteUrl;
                    sharePointItem.ServerRelativeUrl = relativeUrl;
                    sharePointItem.ItemCategory = SharePointItemCategory.Folder;
                    sharePointItem.LastItemModifiedDate = lastModifiedDate;
                    SharePointItems.Add(sharePointItem);

                    // Mirrors the folder model; InternalName is copied though this method never
                    // sets it on the model.
                    SharePointBreadCrumbTreeItemDataModel breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel();
                    breadCrumbItem.DisplayName = sharePointItem.DisplayName;
                    breadCrumbItem.InternalName = sharePointItem.InternalName;
                    breadCrumbItem.ItemCategory = sharePointItem.ItemCategory;
                    breadCrumbItem.ListGuid = sharePointItem.ListGuid;
                    breadCrumbItem.SiteUrl = sharePointItem.SiteUrl;
                    breadCrumbItem.ServerRelativeUrl = sharePointItem.ServerRelativeUrl;
                    breadCrumbItem.Icon = sharePointItem.Icon;
                    breadCrumbItem.LastItemModifiedDate = sharePointItem.LastItemModifiedDate;
                    // The index is taken before dispatching, so the child goes under whichever
                    // breadcrumb entry was last at this moment, i.e. the current location.
                    int count = BreadCrumbViewModel.SharePointBreadCrumbItems.Count;
                    await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        BreadCrumbViewModel.SharePointBreadCrumbItems[count - 1].ItemChildren.Add(breadCrumbItem);
                    }), new object[0]);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "RefreshBreadCrumb", "Error Details: " + ex.StackTrace, new[] { ex.Message });
            }
        }

        /// <summary>
        /// Fills breadCrumbItem and caches it; site data comes from the deepest site in the
        /// breadcrumb trail if there is one, otherwise from sharePointItemTemp.
        /// </summary>
        private async void UpdateBreadCrumbItem(SharePointItemModel sharePointItemTemp, SharePointBreadCrumbTreeItemDataModel breadCrumbItem)
        {
            // Requires the panel's first child to be a SharePointExplorer whose breadcrumb and
            // list controls carry these view-model types as DataContext; otherwise the casts yield
            // null.
            var matchingItem = ExplorerViewModel.ExplorerView.ExplorerPanel.Children[0] as Pelvera.DocKIT.UX.View.SharePointExplorer;
            var dataContextBreadCrumb = matchingItem.BreadCrumbControl.DataContext as SharePointBreadCrumbControlViewModel;
            var dataContextData = matchingItem.ExplorerListControl.DataContext as SharePointExplorerListViewModel;
            // Picks the last, i.e. deepest, root-site or subsite entry in the trail.
            var siteItem = dataContextBreadCrumb.SharePointBreadCrumbItems.Where(a => a.ItemCategory == SharePointItemCategory.RootSite || a.ItemCategory == SharePointItemCategory.SubSite).LastOrDefault();
            if (siteItem != null)
            {
                Guid ID = default(Guid);
                string url = string.Empty;
                // For a subsite entry ListGuid must parse as a GUID; the fetched list's Url fills
                // a missing ServerRelativeUrl before the target URL is built.
                if (siteItem.ItemCategory != SharePointItemCategory.RootSite)
                {
                    ID = new Guid(siteItem.ListGuid);
                    ISPListInfo spList = await dataContextData._sharePointExplorerViewModel._spContextContainer._spContext.Web.GetListAsync(ID.ToString());
                    if (string.IsNullOrEmpty(siteItem.ServerRelativeUrl))
                    {
                        siteItem.ServerRelativeUrl = spList.Url;
                    }
                    url = BuildTargetUrl(siteItem.SiteUrl, siteItem.ServerRelativeUrl);
                    breadCrumbItem.ListGuid = siteItem.ListGuid;
                    breadCrumbItem.SiteUrl = siteItem.SiteUrl;
                }
                else
                {
                    // A root site targets its own URL, and its UniqID stands in for the list GUID.
                    url = siteItem.SiteUrl;
                    breadCrumbItem.ListGuid = siteItem.UniqID.ToString();
                    breadCrumbItem.SiteUrl = siteItem.SiteUrl;
                }

                // Reuses the UniqID of the deepest site entry with the same SiteUrl
                // (case-insensitive), falling back to the passed item's UniqID.
                var parentSite = dataContextBreadCrumb.SharePointBreadCrumbItems.Where(a => string.Equals(a.SiteUrl, breadCrumbItem.SiteUrl, StringComparison.InvariantCultureIgnoreCase) && (a.ItemCategory == SharePointItemCategory.RootSite || a.ItemCategory == SharePointItemCategory.SubSite)).LastOrDefault();
                if (parentSite == null)
                {
                    breadCrumbItem.UniqID = sharePointItemTemp.UniqID;
                }
                else
                {
                    breadCrumbItem.UniqID = parentSite.UniqID;
                }
                breadCrumbItem.TargetUrl = url;
            }
            else if (sharePointItemTemp != null)
            {
                Guid ID = default(Guid);
                string url = string.Empty;
                // Anything that is neither root site nor subsite is treated as a list, so ListGuid
                // must parse as a GUID.
                if (sharePointItemTemp.ItemCategory != SharePointItemCategory.RootSite && sharePointItemTemp.ItemCategory != SharePointItemCategory.SubSite)
                {
                    //Document Library
                    ID = new Guid(sharePointItemTemp.ListGuid);

                    ISPListInfo spList = await dataContextData._sharePointExplorerViewModel._spContextContainer._spContext.Web.GetListAsync(ID.ToString());
                    if (string.IsNullOrEmpty(sharePointItemTemp.ServerRelativeUrl))
                    {
                        sharePointItemTemp.ServerRelativeUrl = spList.Url;
                    }
                    Uri relativeUri = new Uri(new Uri(sharePointItemTemp.SiteUrl), sharePointItemTemp.ServerRelativeUrl);
                    url = string.Format("{0}{1}", sharePointItemTemp.SiteUrl, sharePointItemTemp.ServerRelativeUrl);
                    url = relativeUri.OriginalString;
                    breadCrumbItem.ListGuid = sharePointItemTemp.ListGuid;
                    breadCrumbItem.SiteUrl = sharePointItemTemp.SiteUrl;
                }
                else if (sharePointItemTemp.ItemCategory == SharePointItemCategory.SubSite)
                {
                    //Subsite
                    SPWebInfo currentWeb = await dataContextData._sharePointExplorerViewModel._spContextContainer._spContext.GetWebAsync(sharePointItemTemp.SiteUrl);
                    // The web's own URL and ID are used, and the ID is written back to the item so
                    // the UniqID fallback below picks it up.
                    url = currentWeb.Url;
                    breadCrumbItem.ListGuid = currentWeb.ID.ToString();
                    sharePointItemTemp.UniqID = currentWeb.ID;
                    breadCrumbItem.SiteUrl = currentWeb.Url;
                }
                else
                {
                    //Root Site
                    url = sharePointItemTemp.SiteUrl;
                    // Root site: the URL is the site URL and UniqID serves as the list GUID.
                    breadCrumbItem.ListGuid = sharePointItemTemp.UniqID.ToString();
                    breadCrumbItem.SiteUrl = sharePointItemTemp.SiteUrl;
                }

                // Unlike the site-only match above, any trail entry with the same SiteUrl counts;
                // Guid.Empty means no match and triggers the fallback.
                Guid uniqID = dataContextBreadCrumb.SharePointBreadCrumbItems.Where(a => string.Equals(a.SiteUrl, breadCrumbItem.SiteUrl, StringComparison.InvariantCultureIgnoreCase)).Select(a => a.UniqID).LastOrDefault();
                if (uniqID == default(Guid))
                {
                    breadCrumbItem.UniqID = sharePointItemTemp.UniqID;
                }
                else
                {
                    breadCrumbItem.UniqID = uniqID;
                }
                breadCrumbItem.TargetUrl = url;
            }
            // Caches the item even when both lookups were skipped, leaving its fields as passed
            // in.
            await ExplorerViewModel.AddExplorerCache(breadCrumbItem);

        }

        /// <summary>
        /// Queries the list's ImageUrl property and returns ows_ImagePath from the first row, or an
        /// empty string when there is no row or any step fails.
        /// </summary>
        public static async Task<string> GetSharePointListImage(string siteUrl, Guid itemID, SPOnlineClaimsContext context)
        {
            try
            {
                var listImageQuery = string.Format("{0}/_api/Web/Lists(guid'{1}')/ImageUrl/Properties/ows_ImagePath", siteUrl, itemID.ToString());
                var listImageTask = context.GetDocumentAsync(listImageQuery, true);
                XPathDocument listImageDocument = await listImageTask;
                // Only the first matching row matters, since the loop returns on its first pass.
                foreach (System.Xml.XPath.XPathNavigator a in listImageDocument.CreateNavigator().Select("//xml/row", Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces))
                {
                    // A row without the attribute makes SelectSingleNode return null, so .Value
                    // throws and the catch returns the empty string.
                    var listImage = a.SelectSingleNode("@ows_ImagePath", SPOnlineClaimsContext.DefaultNamespaces).Value;
                    return listImage;
                }

            }
            catch (Exception ex)
            {
                // Unlike the other handlers here, each error is logged with a fresh GUID.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "GetSharePointListImage", "Error in Finding List Image in GetSharePointListImage step", new[] { ex.Message });
            }
            return string.Empty;
        }


    }
}
