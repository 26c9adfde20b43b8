/*
 * Loads the contents of a SharePoint list or folder into the explorer view. The work runs on
 * thread-pool tasks and follows a fixed order: first the import items are loaded, then the last
 * breadcrumb node's children are cleared, then the list items are fetched. Each fetched file or
 * folder becomes a SharePointItemModel appended to FolderItems. Folders are also added as children
 * of the last breadcrumb node. WPF objects such as icons and breadcrumb children are touched only
 * through the application dispatcher. Exceptions are logged and not rethrown, so callers see a
 * task that completes normally even when loading fails.
 */
#region "NameSpaces"
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.Model;
using System.IO;
using System.ComponentModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using Newtonsoft.Json.Linq;
using System.Threading.Tasks;
using System.Diagnostics;
using System.Net.Http;
using Newtonsoft.Json;
using System.Net.Http.Headers;
using Pelvera.Dockit;
using SPUIManagement.Wizards.Views;
using ListItem = Microsoft.SharePoint.Client.ListItem;
using FileSystemObjectType = Microsoft.SharePoint.Client.FileSystemObjectType;
#endregion NameSpaces

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Represents the ViewModel for rendering SharePoint list items in the UX Explorer
    /// </summary>
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        #region Methods

        /// <summary>
        /// Loads documents and folders in the given SharePoint List into a DockIt Context
        /// </summary>
        /// <param name="item">Instance of SharePointItem to be loaded</param>
        public async Task LoadDocumentsInList(SharePointItemModel item)
        {
            // Awaiting the Task.Run means the returned task completes only after every step below
            // has finished, or after a failure has been logged.
            await System.Threading.Tasks.Task.Run(async () =>
            {
                try
                {
                    await LoadItemsToImportItems(item);
                    // The children are cleared before the fetch so that folders added by
                    // LoadSharePointItems land on an emptied node instead of being appended to the
                    // previous listing.
                    await ExpandItemsForNode();
                    var serverRelatievUrl = GetServerRelativeUrlWithoutSiteUrl(item);
                    await GetSharePointChildItems(item, serverRelatievUrl);
                }
                catch (Exception e)
                {
                    // The first failing step skips every later step. The error is logged under a
                    // fresh GUID and swallowed here.
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ResourceDescription.SharePointExplorerLogCategoryName, ResourceDescription.SharePointExplorerGetItemError, e.Message);
                }
            });
        }

        /// <summary>
        /// Clears the children of the last breadcrumb node
        /// </summary>
        private async Task ExpandItemsForNode()
        {
            // Precondition: at least one breadcrumb item must exist. With a count of 3, the node
            // at index 2 is cleared.
            var count = ExplorerViewModel.SharePointBreadCrumbItems.Count;
            // Awaiting the dispatcher operation makes sure the clear has actually run on the UI
            // thread before the fetch that refills this node begins.
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                ExplorerViewModel.SharePointBreadCrumbItems[count - 1].ItemChildren.Clear();
            }));
        }

        /// <summary>
        /// Loads documents in a SharePoint list to the target given SharePoint List Item
        /// </summary>
        /// <param name="item">Instance of SharePointItem for target Item</param>
        /// <param name="serverRelativeUrl">Server relative url of the item</param>
        private async Task GetSharePointChildItems(SharePointItemModel item, string serverRelativeUrl)
        {
            await System.Threading.Tasks.Task.Run(async () =>
            {
                try
                {
                    // The fetch hands its List<ListItem> to this callback. The callback converts
                    // the items and then reports FolderItems.Count, which is the size of the whole
                    // collection and not just this batch.
                    await this.GetSharePointListItemsAsync(async listItems =>
                    {
                        await this.LoadSharePointItems(listItems, item.SiteUrl, item.ListGuid);
                        await FileProperties.DisplaySharePointItemsCount(FolderItems.Count);
                    }, item.SiteUrl, serverRelativeUrl, CancelToken.Token);
                }
                catch (Exception e)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ResourceDescription.SharePointExplorerLogCategoryName, ResourceDescription.SharePointExplorerGetListItemError, e.Message);
                }
                finally
                {
                    // The loading message is reset in finally, so the "loading" state is cleared
                    // whether the fetch succeeded or threw.
                    _sharePointExplorerViewModel.LoadingMsg = string.Empty;
                }
            });
        }

        /// <summary>
        /// Loads the list of documents into the FolderItems collection
        /// </summary>
        ///<param name="itemCollection">Instance of List Items</param>
        /// <param name="siteUrl">Url for Site</param>
        ///<param name="listID">List ID of the List containing the ListItems</param>
        private async Task LoadSharePointItems(List<ListItem> itemCollection, string siteUrl, string listID)
        {
            await System.Threading.Tasks.Task.Run(async () =>
            {
                try
                {
                    // Items are handled in the order they were fetched. Items that are neither
                    // File nor Folder are skipped without being logged.
                    foreach (var item in itemCollection)
                    {
                        if (item.FileSystemObjectType == FileSystemObjectType.File)
                        {
                            // For files, the file name taken from the server relative URL is used
                            // as the display name.
                            var name = Path.GetFileName(item.FieldValuesAsText[DocumentSetMetadata.FileRef].ToString());
                            // The same FileRef value gives both the URL and the display name. For
                            // example, "/sites/a/Docs/report.docx" yields the name "report.docx".
                            var serverRelativeUrl = item.FieldValuesAsText[DocumentSetMetadata.FileRef].ToString();
                            var lastItemModifiedDate = item.FieldValuesAsText[DocumentSetMetadata.Modified].ToString();

                            BitmapSource listIcon = null;
                            var sharePointItem = new SharePointItemModel();
                            // The BitmapImage is created and assigned on the dispatcher thread
                            // because WPF image objects are tied to the thread that created them.
                            // Awaiting the call ensures Icon is set before the item is added to
                            // FolderItems.
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                listIcon = new BitmapImage(new Uri(ResourceDescription.SPFileIconSource));
                                sharePointItem.Icon = listIcon;
                            }));

                            sharePointItem.DisplayName = name;
                            sharePointItem.ListGuid = listID;
                            sharePointItem.SiteUrl = siteUrl;
                            sharePointItem.ServerRelativeUrl = serverRelativeUrl;
                            sharePointItem.ItemCategory = SharePointItemCategory.File;
                            sharePointItem.LastItemModifiedDate = lastItemModifiedDate;
                            FolderItems.Add(sharePointItem);
                        }
                        else if (item.FileSystemObjectType == FileSystemObjectType.Folder)
                        {
                            // Unlike files, folders use the list item's own DisplayName rather
                            // than a name taken from the URL.
                            var name = item.DisplayName;

                            var serverRelativeUrl = item.FieldValuesAsText[DocumentSetMetadata.FileRef].ToString();
                            var lastItemModifiedDate = item.FieldValuesAsText[DocumentSetMetadata.Modified].ToString();

                            // A folder whose trimmed name matches the OneNote folder name
                            // (compared case-insensitively) is left out completely: it is added
                            // neither to FolderItems nor to the breadcrumb tree.
                            if (!string.Equals(name.Trim(), ResourceDescription.OneNoteFolderName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                BitmapSource listIcon = null;
                                var sharePointItem = new SharePointItemModel();
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    listIcon = new BitmapImage(new Uri(ResourceDescription.SPFolderIconSource));
                                    sharePointItem.Icon = listIcon;
                                }));

                                sharePointItem.DisplayName = name;
                                sharePointItem.ListGuid = listID;
                                sharePointItem.SiteUrl = siteUrl;
                                sharePointItem.ServerRelativeUrl = serverRelativeUrl;
                                sharePointItem.ItemCategory = SharePointItemCategory.Folder;
                                sharePointItem.LastItemModifiedDate = lastItemModifiedDate;

                                FolderItems.Add(sharePointItem);

                                // The breadcrumb node copies the folder's fields, so that
                                // navigating from the breadcrumb can use the same site, list and
                                // URL values as the list entry.
                                var breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel();
                                breadCrumbItem.DisplayName = sharePointItem.DisplayName;
                                breadCrumbItem.InternalName = sharePointItem.InternalName;
                                breadCrumbItem.ItemCategory = sharePointItem.ItemCategory;
                                breadCrumbItem.ListGuid = sharePointItem.ListGuid;
                                breadCrumbItem.SiteUrl = sharePointItem.SiteUrl;
                                breadCrumbItem.ServerRelativeUrl = sharePointItem.ServerRelativeUrl;
                                // The breadcrumb node shares the same icon instance that was built
                                // on the dispatcher above.
                                breadCrumbItem.Icon = sharePointItem.Icon;
                                breadCrumbItem.LastItemModifiedDate = sharePointItem.LastItemModifiedDate;
                                // The count is read again for each folder. The child is added to
                                // whatever node is last at that moment, which is normally the node
                                // that ExpandItemsForNode emptied.
                                var count = ExplorerViewModel.SharePointBreadCrumbItems.Count;
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    ExplorerViewModel.SharePointBreadCrumbItems[count - 1].ItemChildren.Add(breadCrumbItem);
                                }));
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // An exception here stops the loop, but items already added to FolderItems and
                    // the breadcrumb remain. The stack trace is appended to the logged
                    // description, and the entry is logged with an empty GUID.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ResourceDescription.SharePointExplorerViewLogCategoryName, ResourceDescription.SharePointExplorerViewLoadItemsError + e.StackTrace, e.Message);
                }
            });
        }
    }
    #endregion Methods
}
