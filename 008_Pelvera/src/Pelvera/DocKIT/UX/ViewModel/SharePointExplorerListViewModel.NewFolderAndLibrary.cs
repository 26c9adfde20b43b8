/*
 * Adds explorer navigation and the creation of folders and document libraries to the SharePoint
 * list view model. MoveNextExplorer reads the breadcrumb and list view models from the live
 * explorer view on the UI thread. It then resolves a target entry from the selected trail entry,
 * or from the clicked item when nothing is selected, and hands it to the explorer cache.
 * CreateNewFolder and CreateNewDocumentLibrary both act on the last trail entry and report through
 * a popup. On success they reload that entry through NavigateByBreadCrumb, and the loading message
 * is cleared on every exit path.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Security.Cryptography;
using System.Windows;
using System.Threading.Tasks;
using System.Xml;

using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core.Utilities;
using SPUIManagement.Wizards.Views;


namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        #region Methods
        /// <summary>
        /// Builds a new breadcrumb entry (ListGuid, SiteUrl, UniqID, TargetUrl) and passes it to
        /// AddExplorerCache. The last selected trail entry takes priority over item. Any exception,
        /// such as a malformed ListGuid string in new Guid, is logged, and then no cache call is
        /// made. If neither a selected entry nor item exists, an empty entry is still cached.
        /// </summary>
        private async Task MoveNextExplorer(SharePointItemModel item)
        {
            try
            {
                // Never reassigned, so AddExplorerCache always receives Guid.Empty here.
                Guid targetItemGUID = Guid.Empty;
                var breadCrumbItem = new Pelvera.DocKIT.UX.View.SharePointBreadCrumbTreeItemDataModel();
                Pelvera.DocKIT.UX.View.SharePointBreadCrumbControlViewModel breadCrumbVM = null;
                var sourceListViewModel = default(SharePointExplorerListViewModel);
                // The explorer's visual tree and its DataContexts belong to the UI thread, so they
                // are read inside the awaited dispatcher call. The three locals are only usable
                // after that await completes.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    var vExplorer = this.ExplorerViewModel.ExplorerView.explorerViewGrid.Children[0] as View.SharePointExplorer;
                    breadCrumbVM = vExplorer._vBreadCrumb.DataContext as Pelvera.DocKIT.UX.View.SharePointBreadCrumbControlViewModel;
                    sourceListViewModel = vExplorer._vSharePointItemsList.DataContext as SharePointExplorerListViewModel;
                }));
                // This local breadCrumbVM comes from the live view, not from the field used by the
                // create methods. Of several selected entries, the last one in trail order wins.
                var targetItem = breadCrumbVM.SharePointBreadCrumbItems.Where(c => c.IsSelected).LastOrDefault();
                if (targetItem != null)
                {
                    Guid targetListGUID = new Guid();
                    var targetItemSiteUrl = string.Empty;
                    // List and folder entries need the list fetched to learn its URL. Site entries
                    // use their SiteUrl directly and reuse their UniqID as the ListGuid.
                    if (targetItem.ItemCategory != SharePointItemCategory.Site)
                    {
                        targetListGUID = new Guid(targetItem.ListGuid);
                        var listResult = await sourceListViewModel._sharePointExplorerViewModel._spContextContainer._spContext.Web.GetListAsync(targetListGUID.ToString());
                        // Writes the fetched list URL back onto the trail entry itself, so later
                        // passes skip the lookup.
                        if (string.IsNullOrEmpty(targetItem.ServerRelativeUrl)) targetItem.ServerRelativeUrl = listResult.Url;
                        targetItemSiteUrl = BuildTargetUrl(targetItem.SiteUrl, targetItem.ServerRelativeUrl);
                        breadCrumbItem.ListGuid = targetItem.ListGuid;
                        breadCrumbItem.SiteUrl = targetItem.SiteUrl;
                    }
                    else
                    {
                        targetItemSiteUrl = targetItem.SiteUrl;
                        breadCrumbItem.ListGuid = targetItem.UniqID.ToString();
                        breadCrumbItem.SiteUrl = targetItem.SiteUrl;
                    }
                    var filteredCollection = breadCrumbVM.SharePointBreadCrumbItems.Where(c => String.Equals(c.SiteUrl, breadCrumbItem.SiteUrl, StringComparison.InvariantCultureIgnoreCase) && (c.ItemCategory == SharePointItemCategory.Site || c.ItemCategory == SharePointItemCategory.SubSite)).LastOrDefault();
                    if (filteredCollection == null)
                        breadCrumbItem.UniqID = item.UniqID;
                    else
                        breadCrumbItem.UniqID = filteredCollection.UniqID;

                    breadCrumbItem.TargetUrl = targetItemSiteUrl;
                }
                else if (item != null)
                {
                    var listDisplayName = item.DisplayName;
                    Guid listGuid = new Guid();
                    var listUrl = string.Empty;
                    if (item.ItemCategory != SharePointItemCategory.Site && item.ItemCategory != SharePointItemCategory.SubSite)
                    {
                        listGuid = new Guid(item.ListGuid);
                        var listResult = await sourceListViewModel._sharePointExplorerViewModel._spContextContainer._spContext.Web.GetListAsync(listGuid.ToString());
                        // As in the selected-entry branch, an empty ServerRelativeUrl is filled
                        // from the fetched list and stored on the item.
                        if (string.IsNullOrEmpty(item.ServerRelativeUrl)) item.ServerRelativeUrl = listResult.Url;
                        var itemTargetUrl = new Uri(new Uri(item.SiteUrl), item.ServerRelativeUrl);
                        listUrl = string.Format("{0}/{1}", item.SiteUrl, item.ServerRelativeUrl);
                        listUrl = BuildTargetUrl(item.SiteUrl, item.ServerRelativeUrl);
                        breadCrumbItem.ListGuid = item.ListGuid;
                        breadCrumbItem.SiteUrl = item.SiteUrl;
                    }
                    else if (item.ItemCategory == SharePointItemCategory.SubSite)
                    {
                        // For a subsite, the web is fetched by URL. Its ID becomes both the
                        // entry's ListGuid and the item's UniqID, and its Url becomes the target.
                        var webSrchResult = await sourceListViewModel._sharePointExplorerViewModel._spContextContainer._spContext.GetWebAsync(item.SiteUrl);
                        var webInfo = webSrchResult;
                        listUrl = webInfo.Url;
                        breadCrumbItem.ListGuid = webInfo.ID.ToString();
                        item.UniqID = webInfo.ID;
                        breadCrumbItem.SiteUrl = webInfo.Url;
                    }
                    else
                    {
                        listUrl = item.SiteUrl;
                        breadCrumbItem.ListGuid = item.UniqID.ToString();
                        breadCrumbItem.SiteUrl = item.SiteUrl;
                    }
                    // Unlike the selected-entry branch, trail entries of any category with the
                    // same site URL qualify. Guid.Empty is read as no match, so item.UniqID is
                    // used instead.
                    var filteredCollection = breadCrumbVM.SharePointBreadCrumbItems.Where(c => String.Equals(c.SiteUrl, breadCrumbItem.SiteUrl, StringComparison.InvariantCultureIgnoreCase)).Select(c => c.UniqID).LastOrDefault();
                    if (filteredCollection == Guid.Empty)
                        breadCrumbItem.UniqID = item.UniqID;
                    else
                        breadCrumbItem.UniqID = filteredCollection;

                    breadCrumbItem.TargetUrl = listUrl;
                }
                await this.ExplorerViewModel.AddExplorerCache(breadCrumbItem, targetItemGUID);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
        }


        /// <summary>
        /// Being async void, callers cannot await it or see its exceptions. Failures inside the try
        /// are logged here instead. folderName is inserted into the request path as given, with no
        /// encoding.
        /// </summary>
        private async void CreateNewFolder(string folderName)
        {
            // Set before any work. Every path below, including the catch, ends by clearing it.
            this._sharePointExplorerViewModel.LoadingMsg = LocalSharePointResourceLoader.GetLocalResource("SPMigratorSearchOperationWait");
            try
            {
                var siteURL = string.Empty;
                var targetItemListName = string.Empty;
                // Reads the field breadCrumbVM, so it depends on that field already being set. An
                // empty trail makes the method do nothing.
                var targetItem = this.breadCrumbVM.SharePointBreadCrumbItems.LastOrDefault();
                if (targetItem != null)
                {
                    // Folders are created only inside a list or a folder under one. When the last
                    // trail entry is a site or subsite, nothing happens and the loading message
                    // is cleared at the end.
                    if (targetItem.ItemCategory != SharePointItemCategory.Site && targetItem.ItemCategory != SharePointItemCategory.SubSite)
                    {
                        #region Processing
                        siteURL = targetItem.ItemCategory == SharePointItemCategory.Site ? this._currentOnlineContext.Web.Url : targetItem.SiteUrl;
                        var namedListSpecified = string.Empty;
                        var webUrl = string.Empty;
                        // The owning list is found by matching ListGuid, case-insensitively,
                        // against List entries in the trail. If none is found, nothing is sent and
                        // the loading message is cleared at the end.
                        var filteredCollection = breadCrumbVM.SharePointBreadCrumbItems.Where(c => String.Equals(c.ListGuid, targetItem.ListGuid, StringComparison.InvariantCultureIgnoreCase) && c.ItemCategory == SharePointItemCategory.List).LastOrDefault();
                        if (filteredCollection != null)
                        {
                            var displayName = filteredCollection.DisplayName;
                            var internalName = filteredCollection.InternalName;
                            // XmlConvert.DecodeName turns escapes such as "_x0020_" back into
                            // characters, so "Shared_x0020_Documents" becomes "Shared Documents".
                            if (!string.IsNullOrWhiteSpace(internalName))
                                internalName = XmlConvert.DecodeName(internalName);

                            // The decoded internal name is preferred as the web path. The display
                            // name is used only when no internal name is stored.
                            webUrl = string.IsNullOrWhiteSpace(internalName) ? displayName : internalName;

                            // A folder target builds the request from the folder's own
                            // server-relative URL. A list target adds its decoded internal name as
                            // ListName.
                            if (targetItem.ItemCategory != SharePointItemCategory.List)
                            {
                                namedListSpecified = string.Format("{0}/SPModernUI/CustomPages/CreateItem.aspx?ListName={{00000000-0000-0000-0000-000000000000}}&Content-Type=Folder&FolderName={1}", targetItem.ServerRelativeUrl, folderName);
                            }
                            else
                            {
                                var listDisplayName = targetItem.DisplayName;
                                var listInternalName = targetItem.InternalName;
                                var listName = string.Empty;
                                // With no internal name on the list entry, listName stays empty
                                // and the request carries an empty ListName value.
                                if (!string.IsNullOrWhiteSpace(listInternalName))
                                    listName = XmlConvert.DecodeName(listInternalName);
                                namedListSpecified = string.Format("{0}/SPModernUI/CustomPages/CreateItem.aspx?ListName={1}&Content-Type=Folder&FolderName={2}", targetItem.ServerRelativeUrl, listName,folderName);
                            }
                            // Only a result of exactly 201 counts as success. Any other value
                            // shows the failure popup without reloading.
                            var response = await CreateFolder(namedListSpecified, webUrl, siteURL);
                            if (response != 201)
                            {
                                this.ExplorerViewModel.PopMessage = LocalSharePointResourceLoader.GetLocalResource("SPMigratorFolderCreationFailed");
                                this.ExplorerViewModel.DisplayPopupMessage();
                                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
                            }
                            else
                            {
                                this.ExplorerViewModel.PopMessage = LocalSharePointResourceLoader.GetLocalResource("SPMigratorFolderCreationCompleted");
                                this.ExplorerViewModel.DisplayPopupMessage();
                                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
                                // Copies the last trail entry into a SharePointItemModel so
                                // NavigateByBreadCrumb reloads the current location. That reload
                                // makes the new folder appear.
                                var breadCrumbModelDispatcher = new SharePointItemModel();
                                // For User entries the shown name comes from UserName rather than
                                // DisplayName.
                                breadCrumbModelDispatcher.DisplayName = targetItem.ItemCategory == SharePointItemCategory.User ? targetItem.UserName : targetItem.DisplayName;
                                breadCrumbModelDispatcher.InternalName = targetItem.InternalName;
                                breadCrumbModelDispatcher.UniqID = targetItem.UniqID;
                                breadCrumbModelDispatcher.ListGuid = targetItem.ListGuid;
                                breadCrumbModelDispatcher.SiteUrl = targetItem.SiteUrl;
                                breadCrumbModelDispatcher.SourceUrl = targetItem.SourceUrl;
                                breadCrumbModelDispatcher.TargetUrl = targetItem.TargetUrl;
                                breadCrumbModelDispatcher.ServerRelativeUrl = targetItem.ServerRelativeUrl;
                                breadCrumbModelDispatcher.UserName = targetItem.UserName;
                                breadCrumbModelDispatcher.UserID = targetItem.UserID;
                                breadCrumbModelDispatcher.LoginName = targetItem.LoginName;
                                breadCrumbModelDispatcher.ItemCategory = targetItem.ItemCategory;
                                breadCrumbModelDispatcher.Icon = targetItem.Icon;
                                this.NavigateByBreadCrumb(breadCrumbModelDispatcher);
                            }
                        }
                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, LocalSharePointResourceLoader.GetLocalResource("SPMigratorCriticalFolderCreationFailure"), ex.Message);
                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
            // Runs after both the normal path and the catch, so the message is cleared even when
            // no branch above did it.
            this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
        }

        /// <summary>
        /// Also async void: the caller gets no result, and the outcome is only shown by popup and
        /// log. libraryName and baseType are passed to CreateNewList unchanged.
        /// </summary>
        private async void CreateNewDocumentLibrary(string libraryName, int baseType)
        {
            this._sharePointExplorerViewModel.LoadingMsg = LocalSharePointResourceLoader.GetLocalResource("SPMigratorSearchOperationWait");
            try
            {
                var siteURL = string.Empty;
                var targetItemListName = string.Empty;
                // Here the last trail entry is used whether or not it is selected, the same as in
                // CreateNewFolder.
                var targetItem = breadCrumbVM.SharePointBreadCrumbItems.LastOrDefault();
                if (targetItem != null)
                {
                    // Libraries are created only while a Site, SubSite or User entry is last. For
                    // any list or folder entry the method just clears the loading message.
                    if (targetItem.ItemCategory == SharePointItemCategory.Site || targetItem.ItemCategory == SharePointItemCategory.SubSite || targetItem.ItemCategory == SharePointItemCategory.User)
                    {
                        #region Processing
                        // A Site entry always uses the current context's web URL. Other entries
                        // use their SiteUrl, and fall back to the context URL when that is blank.
                        siteURL = targetItem.ItemCategory == SharePointItemCategory.Site ? this._currentOnlineContext.Web.Url : targetItem.SiteUrl;
                        if (string.IsNullOrWhiteSpace(siteURL))
                            siteURL = this._currentOnlineContext.Web.Url;
                        var response = await CreateNewList(libraryName, baseType, siteURL);
                        // As with folders, only 201 is taken as success. Failure leaves the trail
                        // unchanged, while success reloads the current entry so the new library
                        // shows.
                        if (response != 201)
                        {
                            this.ExplorerViewModel.PopMessage = LocalSharePointResourceLoader.GetLocalResource("SPMigratorCreateDocumentLibFailureMessage");
                            this.ExplorerViewModel.DisplayPopupMessage();
                            this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
                        }
                        else
                        {
                            this.ExplorerViewModel.PopMessage = LocalSharePointResourceLoader.GetLocalResource("SPMigratorCreateDocumentLibCompletedMessage");
                            this.ExplorerViewModel.DisplayPopupMessage();
                            this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
                            var breadCrumbModelDispatcher = new SharePointItemModel();
                            // Rebuilds the same entry that CreateNewFolder rebuilds. A User
                            // entry's name comes from UserName.
                            breadCrumbModelDispatcher.DisplayName = targetItem.ItemCategory == SharePointItemCategory.User ? targetItem.UserName : targetItem.DisplayName;
                            breadCrumbModelDispatcher.InternalName = targetItem.InternalName;
                            breadCrumbModelDispatcher.UniqID = targetItem.UniqID;
                            breadCrumbModelDispatcher.ListGuid = targetItem.ListGuid;
                            breadCrumbModelDispatcher.SiteUrl = targetItem.SiteUrl;
                            breadCrumbModelDispatcher.SourceUrl = targetItem.SourceUrl;
                            breadCrumbModelDispatcher.TargetUrl = targetItem.TargetUrl;
                            breadCrumbModelDispatcher.ServerRelativeUrl = targetItem.ServerRelativeUrl;
                            breadCrumbModelDispatcher.UserName = targetItem.UserName;
                            breadCrumbModelDispatcher.UserID = targetItem.UserID;
                            breadCrumbModelDispatcher.LoginName = targetItem.LoginName;
                            breadCrumbModelDispatcher.ItemCategory = targetItem.ItemCategory;
                            breadCrumbModelDispatcher.Icon = targetItem.Icon;
                            this.NavigateByBreadCrumb(breadCrumbModelDispatcher);
                        }
                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged with the same resource key as folder failures. The message is then
                // cleared both here and after the try.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, LocalSharePointResourceLoader.GetLocalResource("SPMigratorCriticalFolderCreationFailure"), ex.Message);
                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
            // The final clear covers the case where no branch ran, such as an empty trail or an
            // unsupported category.
            this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
        }
        #endregion
    }
}
