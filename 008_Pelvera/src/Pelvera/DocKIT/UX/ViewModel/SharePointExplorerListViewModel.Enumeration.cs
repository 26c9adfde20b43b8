/*
 * Fills the SharePoint explorer's item list and breadcrumb tree from a connected site. Site
 * browsing walks the child webs of a web, adds a subsite entry and a breadcrumb child for each,
 * and starts a background tally of descendant webs, visible lists and list items that becomes the
 * entry's count text. Library browsing first loads the subfolders and files of the selected
 * breadcrumb's folder, then walks the list's items through a per-item handler. Image objects and
 * breadcrumb collections are touched through the application dispatcher, the walks take the view
 * model's CancelToken, and failures are logged with their message rather than rethrown to callers.
 */
using Folder = Microsoft.SharePoint.Client.Folder;
using ServerException = Microsoft.SharePoint.Client.ServerException;

namespace Pelvera.DocKIT.UX.ViewModel
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Media.Imaging;
    using Pelvera.DocKIT.Core;
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.Utilities;
    using Pelvera.DocKIT.UX.View;
    using System.IO;
    using System.IO.Compression;
using SPUIManagement.Wizards.Views;

    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        #region Explore Site
        /// <summary>
        /// Lists the direct child webs of webInfo as subsite entries; isRoot also registers each
        /// one as a top-level breadcrumb root.
        /// </summary>
        private async Task EnumerateSites(SPWebInfo webInfo, bool isRoot)
        {
            // The whole walk runs on the thread pool, so the caller's thread is not held while the
            // webs are fetched.
            await Task.Run(async () =>
            {
                try
                {
                    this._sharePointExplorerViewModel.LoadingMsg = DockLoc.GetLocResource(AllListEnumKeys.SP_Text_LoadingWebs);

                    BitmapImage webIcon = null;
                    // BitmapImage is a dispatcher-bound WPF object, so it is built on the UI
                    // thread; awaiting the DispatcherOperation makes sure webIcon is assigned
                    // before any entry uses it, and one instance is shared by every subsite entry.
                    await Application.Current.Dispatcher.BeginInvoke((Action)(() => { webIcon = new BitmapImage(new Uri(DockImageLocator.SP_Site)); }));

                    await webInfo.GetWebTraversorAsync(async (SPWebInfo web) =>
                    {
                        SharePointItemModel sharePointItem = new SharePointItemModel()
                        {
                            DisplayName = web.Title,
                            SiteUrl = web.Url,
                            ItemCategory = SharePointItemCategory.SubSite,
                            Icon = webIcon,
                            Description = web.Description
                        };

                        // The entry is shown at once, before its counts are known.
                        this._sharePointExplorerViewModel.ControlItemsList.Add(sharePointItem);

                        // The tally is started and not awaited, so listing goes on while counts
                        // fill in later; GetCount catches its own errors.
                        var _ = Task.Run(async () =>
                        {
                            await GetCount(web, sharePointItem);
                        });

                        // The breadcrumb node copies the entry's fields, so the tree and the item
                        // list describe the same web.
                        var breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel()
                        {
                            DisplayName = sharePointItem.DisplayName,
                            InternalName = sharePointItem.InternalName,
                            ListGuid = sharePointItem.ListGuid,
                            SiteUrl = sharePointItem.SiteUrl,
                            ServerRelativeUrl = sharePointItem.ServerRelativeUrl,
                            ItemCategory = sharePointItem.ItemCategory,
                            Icon = sharePointItem.Icon,
                        };

                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            // A new web becomes a child of the last crumb, the current location;
                            // with an empty path it is not attached anywhere.
                            if (this._sharePointExplorerViewModel.SharePointBreadCrumbItems.Count > 0)
                            {
                                this._sharePointExplorerViewModel.SharePointBreadCrumbItems[this._sharePointExplorerViewModel.SharePointBreadCrumbItems.Count - 1].ItemChildren.Add(breadCrumbItem);
                            }

                            if (isRoot)
                            {
                                this._sharePointExplorerViewModel.RootItems.Add(breadCrumbItem);
                            }
                        }));
                    }, this.CancelToken.Token);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateSites, ex.Message);
                }
            });
        }

        /// <summary>
        /// Tallies everything below web and writes the result into sharePointItem.ItemCount, with
        /// ContainsProgressState marking the work in progress.
        /// </summary>
        private async Task GetCount(SPWebInfo web, SharePointItemModel sharePointItem)
        {
            sharePointItem.ContainsProgressState = ProgressState.Start;

            try
            {
                SPWebInformation webInformation = new SPWebInformation();

                webInformation = await this.GetWebInfo(web, this.CancelToken.Token, webInformation);

                // The localized format gets web, list and item counts in that order, e.g. 3
                // subwebs, 7 visible lists and 120 items.
                sharePointItem.ItemCount = string.Format(DockLoc.GetLocResource(AllListEnumKeys.SP_Text_ItemCount), webInformation.WebCount, webInformation.ListCount, webInformation.ListItemCount);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_GetCount, ex.Message);
            }
            finally
            {
                // Stop is set in finally so the progress state ends even when the tally throws.
                sharePointItem.ContainsProgressState = ProgressState.Stop;
            }
        }

        /// <summary>
        /// Adds this web's visible lists, then recurses into each child web, counting it first; the
        /// starting web itself is not counted. For a root with children A and B, each having one
        /// child, the web count ends at 4.
        /// </summary>
        private async Task<SPWebInformation> GetWebInfo(SPWebInfo webInfo, CancellationToken token, SPWebInformation webInformation)
        {
            webInformation = await this.GetListInfo(webInfo, token, webInformation);

            await webInfo.GetWebTraversorAsync(async (SPWebInfo web) =>
            {
                // Interlocked keeps each increment atomic on the shared SPWebInformation fields.
                Interlocked.Increment(ref webInformation._webCount);

                // The same SPWebInformation object is passed down and handed back, so every level
                // adds to one set of totals.
                webInformation = await this.GetWebInfo(web, token, webInformation);
            }, token);

            return webInformation;
        }

        /// <summary>
        /// Adds the non-hidden lists of one web and their item counts to webInformation; child webs
        /// are not visited here.
        /// </summary>
        private async Task<SPWebInformation> GetListInfo(SPWebInfo webInfo, CancellationToken token, SPWebInformation webInformation)
        {
            // One delay task is made per call and returned for every list, since the callback does
            // its work synchronously and only needs to hand back a Task.
            Task delayTask = Task.Delay(1);

            await webInfo.GetListTraversorAsync((info) => 
            {
                // Hidden lists count toward neither total: lists of 10 and 5 items plus a hidden
                // one of 3 add 2 lists and 15 items.
                if (!info.Hidden)
                {
                    Interlocked.Increment(ref webInformation._listCount);

                    // The item count is widened to long before it is added to the running total.
                    Interlocked.Add(ref webInformation._listItemCount, (long)info.ItemCount);
                }

                return delayTask;
            }, token);

            return webInformation;
        }
        #endregion

        #region Expoler Library
        /// <summary>
        /// async void, so callers cannot await it; errors are logged here and the item's progress
        /// state is cleared at the end.
        /// </summary>
        private async void EnumerateListItems(SharePointItemModel item)
        {
            try
            {
                // Folder and file loading for the selected crumb starts without being awaited and
                // runs alongside the item walk below.
                this.EnumerateItemsAsync();

                await Task.Run(async () =>
                {
                    try
                    {
                        // The stored ListGuid is parsed and normalised to Guid text; a malformed
                        // value throws and is logged by the inner catch.
                        var list = await _sharePointExplorerViewModel._spContextContainer._spContext.Web.GetListAsync(new Guid(item.ListGuid).ToString());

                        // With no folder URL given, the walk starts from the list's own URL, and
                        // that URL is kept on the item.
                        if (string.IsNullOrEmpty(item.ServerRelativeUrl))
                        {
                            item.ServerRelativeUrl = list.Url;
                        }

                        // Each item is handed to the per-item overload, which logs its own
                        // failures so one bad item does not end the walk.
                        await list.EnumerateItemsAsync(item.ServerRelativeUrl, async (info) => { await EnumerateItemsAsync(info, item.SiteUrl, item.ListGuid); }, this.CancelToken.Token);
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateListItems, ex.Message);
                    }
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateListItems, ex.Message);
            }
            finally
            {
                // Runs after the awaited walk finishes or fails, so the progress state ends in
                // every case.
                item.ContainsProgressState = ProgressState.Stop;
            }
        }

        /// <summary>
        /// Adds one enumerated item; the call to AddListItemAsync passes listGuid before webUrl,
        /// the reverse of this method's parameter order.
        /// </summary>
        private async Task EnumerateItemsAsync(SPListItemInfo info, string webUrl, string listGuid)
        {
            try
            {
                await this.AddListItemAsync(info, listGuid, webUrl);
            }
            catch (ServerException ex)
            {
                // Server-side CSOM errors and all other errors are both logged, and neither is
                // rethrown to the enumerator.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateItemsAsync, ex.Message);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateItemsAsync, ex.Message);
            }
        }

        /// <summary>
        /// Loads the subfolders and files of the selected breadcrumb's folder into both the item
        /// list and that crumb's children.
        /// </summary>
        private async void EnumerateItemsAsync()
        {
            try
            {
                // Children are fetched only while the crumb has none, so a revisited crumb is not
                // loaded again. A null selection throws here and is logged by the outer catch.
                if (this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ItemChildren.Count == 0)
                {
                    try
                    {
                        this._sharePointExplorerViewModel.LoadingMsg = DockLoc.GetLocResource(AllListEnumKeys.SP_Text_LoadingItems);

                        BitmapImage bitmapImageFolderIcon = null;
                        // Both icons are made on the UI thread, one shared by all folders and one
                        // by all files.
                        await Application.Current.Dispatcher.BeginInvoke((Action)(() => { bitmapImageFolderIcon = new BitmapImage(new Uri(DockImageLocator.SP_Folder)); }));

                        BitmapImage bitmapImageDocIcon = null;
                        await Application.Current.Dispatcher.BeginInvoke((Action)(() => { bitmapImageDocIcon = new BitmapImage(new Uri(DockImageLocator.SP_File)); }));

                        // The result is used synchronously as a client context for the selected
                        // crumb's site.
                        var clientContext = this._sharePointExplorerViewModel._spContextContainer._spContext.CreateClientContextAsync(this._sharePointExplorerViewModel.SelectedBreadCrumbItem.SiteUrl);
                        Folder nextFolder = clientContext.Web.GetFolderByServerRelativeUrl(this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ServerRelativeUrl);

                        // The folder, its subfolders and its files are queued together and fetched
                        // in one ExecuteQuery round trip.
                        clientContext.Load(nextFolder);

                        clientContext.Load(nextFolder.Folders);
                        clientContext.Load(nextFolder.Files);
                        // ExecuteQuery blocks the calling thread until the batched request
                        // returns.
                        clientContext.ExecuteQuery();

                        // The folder named exactly "Forms" is left out; the comparison is
                        // case-sensitive.
                        var foldersList = nextFolder.Folders.Where(p => p.Name != "Forms");
                        var filesList = nextFolder.Files;

                        // Breadcrumb children are gathered here first, folders before files, and
                        // added to the crumb in one dispatcher pass.
                        List<SharePointBreadCrumbTreeItemDataModel> itemChildrenList = new List<SharePointBreadCrumbTreeItemDataModel>();

                        foreach (var folder in foldersList)
                        {
                            SharePointItemModel sharePointItem = new SharePointItemModel()
                            {
                                DisplayName = folder.Name,
                                InternalName = folder.Name,
                                ServerRelativeUrl = folder.ServerRelativeUrl,
                                SiteUrl = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.SiteUrl,
                                ListGuid = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ListGuid,
                                Description = folder.Url,
                                ItemCategory = SharePointItemCategory.Folder,
                                Icon = bitmapImageFolderIcon
                            };

                            // Folders reach the item list before any file, because the file loop
                            // runs after this one.
                            this._sharePointExplorerViewModel.ControlItemsList.Add(sharePointItem);

                            var listBreadCrumbItem = new SharePointBreadCrumbTreeItemDataModel()
                            {
                                DisplayName = sharePointItem.DisplayName,
                                InternalName = sharePointItem.InternalName,
                                ListGuid = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ListGuid,
                                SiteUrl = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.SiteUrl,
                                ServerRelativeUrl = sharePointItem.ServerRelativeUrl,
                                ItemCategory = sharePointItem.ItemCategory,
                                Icon = sharePointItem.Icon,
                            };

                            itemChildrenList.Add(listBreadCrumbItem);
                        }

                        foreach (var file in filesList)
                        {
                            SharePointItemModel sharePointItem = new SharePointItemModel()
                            {
                                DisplayName = file.Name,
                                InternalName = file.Name,
                                ServerRelativeUrl = file.ServerRelativeUrl,
                                SiteUrl = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.SiteUrl,
                                ListGuid = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ListGuid,
                                Description = file.Url,
                                ItemCategory = SharePointItemCategory.File,
                                Icon = bitmapImageDocIcon
                            };

                            this._sharePointExplorerViewModel.ControlItemsList.Add(sharePointItem);

                            var listBreadCrumbItem = new SharePointBreadCrumbTreeItemDataModel()
                            {
                                DisplayName = sharePointItem.DisplayName,
                                InternalName = sharePointItem.InternalName,
                                ListGuid = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ListGuid,
                                SiteUrl = this._sharePointExplorerViewModel.SelectedBreadCrumbItem.SiteUrl,
                                ServerRelativeUrl = sharePointItem.ServerRelativeUrl,
                                ItemCategory = sharePointItem.ItemCategory,
                                Icon = sharePointItem.Icon,
                            };

                            itemChildrenList.Add(listBreadCrumbItem);
                        }

                        // The dispatcher call is not awaited, so the crumb's children may appear
                        // after this method has returned.
                        Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            foreach (var childItem in itemChildrenList)
                            {
                                this._sharePointExplorerViewModel.SelectedBreadCrumbItem.ItemChildren.Add(childItem);
                            }
                        }));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateItemsAsync, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CoreEnumKeys.Code_NavigateProject, CoreEnumKeys.Message_EnumerateItemsAsync, ex.Message);
            }
        }
        #endregion
    }
}
