/*
 * Loads what a SharePoint site offers for browsing: the web's time zone description and the lists
 * and libraries read from an XML partial-view document fetched through an `SPOnlineClaimsContext`.
 * `MSListsEntryPoint` turns the document's entries straight into a list of `SharePointItemModel`.
 * The two iterator methods only fetch and select entries, and `SearchSubSitesFromMsSharePointList`
 * then walks them, adding to `filteredSharePointItems` and to the breadcrumb tree. Bitmap icons
 * and tree collections are touched only inside WPF dispatcher callbacks. Failures are logged and
 * swallowed, so callers get a partial list or a null iterator rather than an exception.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using SPUIManagement.Wizards.Views;
using WF = System.Windows.Forms;

namespace Pelvera.DocKIT.UX.ViewModel
{
    #region Class

    /// <summary>
    /// Represents SharePointExplorerListViewModel
    /// </summary>
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        private async Task LoadSharePoint2013Site()
        {
            // Fetches the web for `WebUrl` from `_currentOnlineContext`; the time zone description
            // is a separate awaitable on the returned object.
            var webCacheItem = await _currentOnlineContext.GetWebAsync(WebUrl);

            var webInformation = webCacheItem;
            var timeZone = await webInformation.WebTimeZoneDescription;
            // A blank or null description leaves `WebTimeZoneDescription`,
            // `CurrentWebTimeZoneDescription` and the value set by `SetTimeZoneValue` unchanged;
            // only a non-blank one updates all three.
            if (!string.IsNullOrWhiteSpace(timeZone))
            {
                WebTimeZoneDescription = CurrentWebTimeZoneDescription = timeZone;
                SetTimeZoneValue(webInformation);
            }
        }

        private async Task<List<SharePointItemModel>> MSListsEntryPoint(string siteUrl, SPOnlineClaimsContext context)
        {
            // Items are added as entries are read, so if an exception stops the loop the caller
            // still receives every item collected before it.
            var sharepointitems = new List<SharePointItemModel>();
            try
            {
                // The document is requested from `context.Web.Url`, not from `siteUrl`; `siteUrl`
                // is used only to build the icon address.
                var rootNode = await context.GetDocumentAsync(context.Web.Url + SPODataConstants.MsPartialViewUrl, true);
                var nodes = rootNode.CreateNavigator().Select(SPODataConstants.MsxPartialViewEntryPath, SPOnlineClaimsContext.DefaultNamespaces);
                foreach (XPathNavigator node in nodes)
                {
                    // `SelectSingleNode` returns null when a path has no match, so `.Value` then
                    // throws and the catch ends the whole scan at the first entry missing any of
                    // these fields.
                    string displayName = node.SelectSingleNode(SPODataConstants.MsxDisplayName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string listId = node.SelectSingleNode(SPODataConstants.MsxListGuidPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string relativeUrl = node.SelectSingleNode(SPODataConstants.MsxRelativeUrlPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string displayInternalName = node.SelectSingleNode(SPODataConstants.MsxDisplayInternalName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string internalName = node.SelectSingleNode(SPODataConstants.MsxInternalNamePath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    var imgUrl = node.SelectSingleNode(SPODataConstants.MsIconURL, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    // The visible flag must parse as an integer; a non-numeric value throws and
                    // ends the scan like a missing field.
                    var visible = Convert.ToInt32(node.SelectSingleNode(SPODataConstants.MssVisible, SPOnlineClaimsContext.DefaultNamespaces).Value);
                    // Although not stored, this value must still parse as a date, or the scan
                    // stops here.
                    var lastName = node.SelectSingleNode(SPODataConstants.MssLastModify, SPOnlineClaimsContext.DefaultNamespaces).ValueAsDateTime;
                    // Keeps an entry only when its display internal name differs from
                    // `MsVisibleList` (ordinal, case-sensitive here) and its visible flag is
                    // exactly 1.
                    if (displayInternalName != SPODataConstants.MsVisibleList && visible == 1)
                    {
                        var sharePointItem = new SharePointItemModel();
                        sharePointItem.DisplayName = displayName;
                        // `DecodeName` turns `_xHHHH_` escapes back into characters, e.g.
                        // "My_x0020_List" becomes "My List".
                        sharePointItem.InternalName = XmlConvert.DecodeName(internalName);
                        sharePointItem.ListGuid = listId;
                        sharePointItem.SiteUrl = context.Web.Url;
                        sharePointItem.ServerRelativeUrl = relativeUrl;
                        sharePointItem.ItemCategory = SharePointItemCategory.List;
                        // `BitmapImage` is a dispatcher-bound object, so it is built on the UI
                        // thread; awaiting the operation means the icon is set before the item is
                        // added. Its address is `siteUrl` + `MsxFileName` + the entry's icon path.
                        await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() => sharePointItem.Icon = new System.Windows.Media.Imaging.BitmapImage(new Uri(siteUrl + SPODataConstants.MsxFileName + imgUrl))));
                        sharepointitems.Add(sharePointItem);
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FileOperonSuccessKeeper.LoadingSRFromDoc,
                      FileOperonSuccessKeeper.FailedToLoadSubSites, exception.Message);
            }
            return sharepointitems;
        }

        private async Task<XPathNodeIterator> MSListsEntryPointForSearching(string siteUrl, SPOnlineClaimsContext context)
        {
            // Stays null if fetching or selecting fails, and the caller treats null as "no
            // entries".
            XPathNodeIterator navigator = null;
            try
            {
                // Unlike `MSListsEntryPoint`, the document comes from `siteUrl`, so this can be
                // pointed at a subsite. The returned iterator is lazy: entries are read only when
                // `SearchSubSitesFromMsSharePointList` enumerates it.
                var rootNode = await context.GetDocumentAsync(siteUrl + SPODataConstants.MsPartialViewUrl, true);
                var node = rootNode.CreateNavigator();
                navigator = node.Select(SPODataConstants.MsxPartialViewEntryPath, SPOnlineClaimsContext.DefaultNamespaces);
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FileOperonSuccessKeeper.LoadingSRFromDoc, FileOperonSuccessKeeper.FailedToLoadSubSites, exception.Message);
            }
            return navigator;
        }

        private async Task<XPathNodeIterator> MSListsSearchSubSitesEntryPoint(string siteUrl, SPOnlineClaimsContext context)
        {
            // Same pattern as `MSListsEntryPointForSearching`, but reads the
            // `MsPartialMasterSubView` document and logs the search-specific failure message.
            XPathNodeIterator navigator = null;
            try
            {
                var rootNode = await context.GetDocumentAsync(siteUrl + SPODataConstants.MsPartialMasterSubView, true);
                var node = rootNode.CreateNavigator();
                navigator = node.Select(SPODataConstants.MsxPartialViewEntryPath, SPOnlineClaimsContext.DefaultNamespaces);
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FileOperonSuccessKeeper.LoadingSRFromDoc, FileOperonSuccessKeeper.FailedToLoadSubSitesForSearch, exception.Message);
            }
            return navigator;
        }

        //SP onlien MS List search subsites start
        private async Task SearchSubSitesFromMsSharePointList(CancellationToken token, XPathNodeIterator Iterator, string orginPath, bool isRoot)
        {
            // Walks an iterator from one of the methods above for a site at `orginPath`. Each
            // accepted entry becomes a `SharePointItemModel` in `filteredSharePointItems` and a
            // breadcrumb child under the current breadcrumb item. It is also added to `RootItems`
            // when `isRoot` is set.
            try
            {
                // The loading message is set here but not cleared by this method.
                _sharePointExplorerViewModel.LoadingMsg = FileOperonSuccessKeeper.Loading;
                int count;
                // A null iterator, the result of a failed load, adds nothing and logs nothing
                // further.
                if (Iterator != null)
                {
                    // The breadcrumb count is captured once, so every child goes under the item
                    // that was last when the scan began. For example, with three breadcrumbs all
                    // children go under index 2. At least one breadcrumb item must exist.
                    count = sharePointExplorerTreeItemDataModel.SharePointBreadCrumbItems.Count;
                    foreach (XPathNavigator node in Iterator)
                    {
                        // Cancellation is checked only between entries; breaking leaves the items
                        // already added in place and raises no exception.
                        if (token.IsCancellationRequested)
                            break;
                        var displayInternalName = node.SelectSingleNode(SPODataConstants.MsxDisplayInternalName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        // The visible flag and template are parsed for every entry, even in the
                        // branch that ignores visibility. A non-numeric value therefore ends the
                        // whole scan through the catch.
                        var visible = Convert.ToInt32(node.SelectSingleNode(SPODataConstants.MssVisible, SPOnlineClaimsContext.DefaultNamespaces).Value);
                        var sharePointItem = new SharePointItemModel();
                        var imgUrl = node.SelectSingleNode(SPODataConstants.MsIconURL, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        var baseTemplate = node.SelectSingleNode(SPODataConstants.MssTemplateType, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        // Runs on the UI thread and is awaited, so the icon is assigned before the
                        // item and its breadcrumb copy are built. `orginIcon` is a shared field
                        // overwritten for each entry.
                        await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                         {
                             var uri = new Uri(orginPath + SPODataConstants.MsxFileName + imgUrl);
                             orginIcon = new System.Windows.Media.Imaging.BitmapImage(uri);

                             sharePointItem.Icon = orginIcon;
                             // Download tracking applies only when no `.png` for this base
                             // template exists yet in `TargetIconFolderPath` and the bitmap is
                             // still downloading.
                             if (!System.IO.File.Exists(System.IO.Path.Combine(Pelvera.DocKIT.Core.Product.TargetIconFolderPath, baseTemplate + SPODataConstants.PngExtension)))
                             {
                                 if (orginIcon.IsDownloading)
                                 {
                                     var targetIconCache = new TargetIconCache();
                                     targetIconCache._icon = orginIcon;
                                     targetIconCache._baseTemplate = Convert.ToInt32(baseTemplate);
                                     // Whether an entry counts as already cached depends on
                                     // `TargetIconCache` equality. `OrginIcon_DownloadCompleted`
                                     // is attached in both cases.
                                     if (!_targetIconCacheList.Contains(targetIconCache))
                                     {
                                         _targetIconCacheList.Add(targetIconCache);
                                     }
                                     else
                                     {
                                         targetIconCache = null;
                                     }
                                     orginIcon.DownloadCompleted += OrginIcon_DownloadCompleted;
                                 }
                             }

                         }));
                        // Document-library jobs with files and folders skip the visibility test
                        // and keep hidden lists too; every other job type keeps only entries whose
                        // flag is 1. Both paths exclude `MsVisibleList`, ignoring case here.
                        if (_migrationViewModel._settings.MigrationJobType != JobType.DocumentLibraryWithFilesAndFolders)
                        {
                            if (!string.Equals(displayInternalName, SPODataConstants.MsVisibleList, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (visible == 1)
                                {
                                    var displayName = node.SelectSingleNode(SPODataConstants.MsxDisplayName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                    var listId = node.SelectSingleNode(SPODataConstants.MsxListGuidPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                    var relativeUrl = node.SelectSingleNode(SPODataConstants.MsxRelativeUrlPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                    string internalName = node.SelectSingleNode(SPODataConstants.MsxInternalNamePath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                    var listOrLibraryItemCount = node.SelectSingleNode(SPODataConstants.MsxitemCount, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                    var lastItemModifiedDate = node.SelectSingleNode(SPODataConstants.MssLastModify, SPOnlineClaimsContext.DefaultNamespaces).ValueAsDateTime;
                                    var description = node.SelectSingleNode(SPODataConstants.MssDescription, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                    sharePointItem.BaseTemplate = baseTemplate;
                                    sharePointItem.DisplayName = $"{displayName}";
                                    // A blank internal name leaves `InternalName` unset rather
                                    // than decoding an empty value.
                                    if (!string.IsNullOrWhiteSpace(internalName))
                                    {
                                        sharePointItem.InternalName = XmlConvert.DecodeName(internalName);
                                    }
                                    sharePointItem.ListGuid = listId;
                                    sharePointItem.SiteUrl = orginPath;
                                    sharePointItem.ServerRelativeUrl = relativeUrl;
                                    sharePointItem.Description = description;
                                    // The count is kept as text: the raw count string followed by
                                    // the `Items` constant, e.g. "42" plus that suffix.
                                    sharePointItem.ItemCount = listOrLibraryItemCount + SPODataConstants.Items;
                                    // The modified date is shifted to local time and formatted
                                    // with the current culture.
                                    sharePointItem.LastItemModifiedDate = lastItemModifiedDate.ToLocalTime().ToString();
                                    sharePointItem.ItemCategory = SharePointItemCategory.List;

                                    // This list is filled outside the dispatcher, while the tree
                                    // collections below are changed only on the UI thread.
                                    filteredSharePointItems.Add(sharePointItem);


                                    var breadCrumbItem = new View.SharePointBreadCrumbTreeItemDataModel();
                                    breadCrumbItem.DisplayName = $"{displayName}";
                                    // The breadcrumb keeps the raw encoded internal name, unlike
                                    // the decoded name on `sharePointItem`.
                                    breadCrumbItem.InternalName = internalName;
                                    breadCrumbItem.ListGuid = listId;
                                    breadCrumbItem.SiteUrl = orginPath;
                                    breadCrumbItem.ServerRelativeUrl = relativeUrl;
                                    breadCrumbItem.ItemCategory = SharePointItemCategory.List;
                                    // Breadcrumb and list item share the same `BitmapImage`
                                    // instance.
                                    breadCrumbItem.Icon = sharePointItem.Icon;
                                    breadCrumbItem.BaseTemplate = baseTemplate;
                                    // Awaited on the UI thread so tree additions keep the
                                    // iterator's order; root-level scans also put the item into
                                    // `RootItems`.
                                    await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        sharePointExplorerTreeItemDataModel.SharePointBreadCrumbItems[count - 1].ItemChildren.Add(breadCrumbItem);
                                        if (isRoot)
                                        {
                                            sharePointExplorerTreeItemDataModel.RootItems.Add(breadCrumbItem);
                                        }
                                    }));
                                }
                            }
                        }
                        else
                        {
                            // Same mapping as the visible-only branch, minus the visible-flag
                            // test.
                            if (!string.Equals(displayInternalName, SPODataConstants.MsVisibleList, StringComparison.InvariantCultureIgnoreCase))
                            {
                                var displayName = node.SelectSingleNode(SPODataConstants.MsxDisplayName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                var listId = node.SelectSingleNode(SPODataConstants.MsxListGuidPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                var relativeUrl = node.SelectSingleNode(SPODataConstants.MsxRelativeUrlPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                string internalName = node.SelectSingleNode(SPODataConstants.MsxInternalNamePath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                var listOrLibraryItemCount = node.SelectSingleNode(SPODataConstants.MsxitemCount, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                var lastItemModifiedDate = node.SelectSingleNode(SPODataConstants.MssLastModify, SPOnlineClaimsContext.DefaultNamespaces).ValueAsDateTime;
                                var description = node.SelectSingleNode(SPODataConstants.MssDescription, SPOnlineClaimsContext.DefaultNamespaces).Value;
                                sharePointItem.BaseTemplate = baseTemplate;
                                sharePointItem.DisplayName = $"{displayName}";


                                if (!string.IsNullOrWhiteSpace(internalName))
                                {
                                    sharePointItem.InternalName = XmlConvert.DecodeName(internalName);
                                }


                                sharePointItem.ListGuid = listId;
                                sharePointItem.SiteUrl = orginPath;
                                sharePointItem.ServerRelativeUrl = relativeUrl;
                                sharePointItem.Description = description;
                                sharePointItem.ItemCount = listOrLibraryItemCount + SPODataConstants.Items;
                                sharePointItem.LastItemModifiedDate = lastItemModifiedDate.ToLocalTime().ToString();
                                sharePointItem.ItemCategory = SharePointItemCategory.List;

                                filteredSharePointItems.Add(sharePointItem);


                                // The breadcrumb copy carries the same identifying fields as the
                                // list item, so selecting it in the tree can locate the same list.
                                var breadCrumbItem = new View.SharePointBreadCrumbTreeItemDataModel();
                                breadCrumbItem.DisplayName = $"{displayName}";
                                breadCrumbItem.InternalName = internalName;
                                breadCrumbItem.ListGuid = listId;
                                breadCrumbItem.SiteUrl = orginPath;
                                breadCrumbItem.ServerRelativeUrl = relativeUrl;
                                breadCrumbItem.ItemCategory = SharePointItemCategory.List;
                                breadCrumbItem.Icon = sharePointItem.Icon;
                                breadCrumbItem.BaseTemplate = baseTemplate;
                                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    sharePointExplorerTreeItemDataModel.SharePointBreadCrumbItems[count - 1].ItemChildren.Add(breadCrumbItem);
                                    if (isRoot)
                                    {
                                        sharePointExplorerTreeItemDataModel.RootItems.Add(breadCrumbItem);
                                    }
                                }));
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Any failure is logged and ends the scan. Items and breadcrumbs added before it
                // stay in place.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FileOperonSuccessKeeper.SearchSubSites, FileOperonSuccessKeeper.FailedToSearchSubSites, exception.Message);
            }
        }
        //SP onlien MS List search subsites end
    }

    #endregion
}
