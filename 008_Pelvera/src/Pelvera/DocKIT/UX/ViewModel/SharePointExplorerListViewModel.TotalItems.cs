/*
 * Loads a user's personal site into the explorer and marks tree nodes with how many pending import
 * items target them. FillUserPersonalSites looks up or creates a context for the user's personal
 * site and caches it by login name in the shared context container. If the user is not a site
 * admin, it requests the grant, then rebuilds and re-caches the context. It then loads child items
 * and registers the user as a OneDrive entry. CalculateTotalItems selects tree items and passes
 * each to CalculateTotalItemsForSingleItem, which counts the main view model's import items whose
 * TargetPath equals the item's target URL; every method logs failures instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Utilities;
using Tasks = System.Threading.Tasks;
using System.Security;
using Newtonsoft.Json;
using System.Linq.Expressions;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Represents the SharePointExplorerListViewModel.
    /// </summary>
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        /// <summary>
        /// Fill the personal sites to the tree view
        /// </summary>
        /// <param name="item">Represent the SharePointItemModel</param>
        /// <returns>Nothing</returns>
        public async void FillUserPersonalSites(SharePointItemModel item)
        {
            // The method is async void, so callers cannot await it or observe its failures; this
            // try/catch is the only place its exceptions are handled.
            try
            {
                SPOnlineClaimsContext siteUrlContext = null;
                string userPersonalSite = string.Empty;

                if (this._sharePointExplorerViewModel._spContextContainer._allUserContexts != null && this._sharePointExplorerViewModel._spContextContainer._allUserContexts.Count > 0)
                {
                    // Cached contexts are keyed by login name with an ordinal, case-sensitive
                    // comparison; a miss leaves siteUrlContext null.
                    siteUrlContext = this._sharePointExplorerViewModel._spContextContainer._allUserContexts.Where(r => string.Equals(r.Key, item.LoginName)).Select(m => m.Value).FirstOrDefault();
                }

                // On a cache miss, the personal site URL is resolved through the current context,
                // stored on the item, and a new context for it is created and cached under the
                // login name.
                if (siteUrlContext == null)
                {
                    this._sharePointExplorerViewModel.LoadingMsg = Resources.strLoadingMsgUserPersonalSite;

                    userPersonalSite = await this._sharePointExplorerViewModel._spContextContainer._currentContext.GetPersonalSiteUrl(item.LoginName);
                    item.PersonalUrl = userPersonalSite;


                    siteUrlContext = await SPOnlineClaimsContext.CreateContextAsync(userPersonalSite, this._sharePointExplorerViewModel._spContextContainer._currentContext, true);
                    if (this._sharePointExplorerViewModel._spContextContainer._allUserContexts == null)
                    {
                        this._sharePointExplorerViewModel._spContextContainer._allUserContexts = new Dictionary<string, SPOnlineClaimsContext>();
                    }

                    this._sharePointExplorerViewModel._spContextContainer._allUserContexts.Add(item.LoginName, siteUrlContext);
                }
                else
                    userPersonalSite = siteUrlContext.Web.Url;

                // CalculateTotalItemsForSingleItem later resolves list root folders through
                // _currentOnlineContext, so it must point at this personal site before child items
                // are counted.
                this._currentOnlineContext = siteUrlContext;
                bool isGranted = false;
                // When the user is not a site admin, the grant is attempted and its result is kept
                // in isGranted. The old context is then disposed and a new one is created for the
                // same URL, and that new one replaces the cached entry.
                if (!siteUrlContext.IsSiteAdmin)
                {
                    this._sharePointExplorerViewModel.LoadingMsg = Resources.strGettingGrantSitePermission;

                    if (this._sharePointExplorerViewModel._spContextContainer._grantedUserContexts == null)
                    {
                        this._sharePointExplorerViewModel._spContextContainer._grantedUserContexts = new List<SPOnlineClaimsContext>();
                    }
                    bool isSiteAdminPermission = await GrantSiteAdminPermission(item);

                    isGranted = isSiteAdminPermission;
                    siteUrlContext.Dispose();
                    siteUrlContext = null;
                    siteUrlContext = await SPOnlineClaimsContext.CreateContextAsync(userPersonalSite, this._sharePointExplorerViewModel._spContextContainer._currentContext, true);

                    // The break right after Remove and Add is required, because continuing to
                    // enumerate a Dictionary after changing it throws InvalidOperationException.
                    foreach (var onlineContext in this._sharePointExplorerViewModel._spContextContainer._allUserContexts)
                    {
                        if (string.Equals(item.LoginName, onlineContext.Key))
                        {
                            this._sharePointExplorerViewModel._spContextContainer._allUserContexts.Remove(onlineContext.Key);
                            this._sharePointExplorerViewModel._spContextContainer._allUserContexts.Add(item.LoginName, siteUrlContext);
                            break;
                        }
                    }
                    // Each rebuilt context is also added to _grantedUserContexts, so a user
                    // handled more than once can appear there more than once.
                    this._sharePointExplorerViewModel._spContextContainer._grantedUserContexts.Add(siteUrlContext);
                    this._currentOnlineContext = siteUrlContext;
                }

                // isRoot is false, so the lists and sites are loaded as children rather than as a
                // root.
                await GetChildItems(siteUrlContext.Web.Url, siteUrlContext, false);

                // PersonalUrl is taken from the final context's Web.Url, so after a rebuild it
                // reflects the rebuilt context.
                var m = new OneDriveUsersModel();
                m.UserID = item.UserID;
                m.UserName = item.UserName;
                m.UserAccountName = item.LoginName;
                m.PersonalUrl = siteUrlContext.Web.Url;
                m.IsGranted = isGranted;

                await this.AddOneDriveUser(m);
                siteUrlContext = null;
                userPersonalSite = null;
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, each time with a fresh Guid as its
                // identifier.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SharepointExplorerVM, Resources.msgErrorOneDriveItems, ex.Message);
            }

            finally
            {
                // The loading message is cleared on both success and failure.
                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
        }

        /// <summary>
        /// Calculate the total items for the matching items
        /// </summary>
        /// <param name="internalName">Represent the internal name</param>
        /// <param name="targetPath">Represent the target path</param>
        /// <returns>Nothing</returns>
        public async Task CalculateTotalItems(string internalName, string targetPath)
        {
            try
            {
                List<SharePointItemModel> childItems = null;
                // An item matches when its InternalName or its DisplayName equals the name,
                // ignoring case.
                if (!string.IsNullOrWhiteSpace(internalName))
                {
                    childItems = this.Items.Where(a => string.Equals(a.InternalName, internalName, StringComparison.InvariantCultureIgnoreCase) || string.Equals(a.DisplayName, internalName, StringComparison.InvariantCultureIgnoreCase)).ToList();
                }
                // If no item matches by name, or no name is given, items are matched by site URL
                // instead. Trailing slashes are trimmed on both sides, so "…/sites/a/" matches
                // "…/sites/a". A null targetPath throws here, and the catch below logs it.
                if (childItems == null || childItems.Count == 0)
                {
                    targetPath = targetPath.TrimEnd('/');
                    childItems = this.Items.Where(a => string.Equals(a.SiteUrl.TrimEnd('/'), targetPath, StringComparison.InvariantCultureIgnoreCase)).ToList();
                }

                // Items are processed one at a time, each awaited before the next starts.
                foreach (SharePointItemModel currentItem in childItems)
                {
                    await CalculateTotalItemsForSingleItem(currentItem);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SPExplorerVM, Resources.msgErrorCalculateTotalItemsForSingleItem, ex.Message);
            }
        }

        /// <summary>
        /// Calculate the total items for single item
        /// </summary>
        /// <param name="currentItem">Represent the SharePointItemModel</param>
        /// <returns>Nothing</returns>
        public async Task CalculateTotalItemsForSingleItem(SharePointItemModel currentItem)
        {
            try
            {
                var importItems = this._mainViewModel.ImportItems;

                string targetUrl = string.Empty;

                // Taken together, these checks pass only when ItemCategory is List. Lists use the
                // server-relative URL of their root folder; every other category uses its own
                // ServerRelativeUrl.
                if (currentItem.ItemCategory != SharePointItemCategory.None && currentItem.ItemCategory != SharePointItemCategory.SubSite && currentItem.ItemCategory == SharePointItemCategory.List)
                {
                    // new Guid throws on a malformed ListGuid; the catch below logs that failure.
                    string rootFolder = await this._sharePointExplorerViewModel.GetTargetServerRelativeUrl(this._currentOnlineContext, new Guid(currentItem.ListGuid), currentItem.SiteUrl);

                    targetUrl = BuildTargetUrl(currentItem.SiteUrl, rootFolder);
                }
                else
                    targetUrl = BuildTargetUrl(currentItem.SiteUrl, currentItem.ServerRelativeUrl);

                targetUrl = targetUrl.TrimEnd('/');

                // The count is the number of import items whose TargetPath equals targetUrl,
                // ignoring case and trailing slashes.
                var itemsToImport = importItems.Where(i => string.Equals(i.TargetPath.TrimEnd('/'), targetUrl, StringComparison.InvariantCultureIgnoreCase)).ToList();

                // When there are matches, the count is stored as text. When there are none, only
                // TotalItems is cleared, and IsItemsAvailable and CanAnimate keep their previous
                // values.
                if (itemsToImport.Count > 0)
                {
                    currentItem.IsItemsAvailable = true;
                    currentItem.TotalItems = itemsToImport.Count.ToString();
                    currentItem.CanAnimate = true;
                }
                else
                {
                    currentItem.TotalItems = string.Empty;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SPExplorerVM, Resources.msgErrorCalculateSingleItem, ex.Message);
            }
        }

        /// <summary>
        /// Loads lists and subsites from the container's _spContext. The url and onlinecontext
        /// arguments are not read here; isRoot is passed on to both loaders.
        /// </summary>
        private async Task GetChildItems(string url, SPOnlineClaimsContext onlinecontext, bool isRoot)
        {
            try
            {
                if (this._sharePointExplorerViewModel._spContextContainer._spContext != null)
                {
                    var context = this._sharePointExplorerViewModel._spContextContainer._spContext;

                    if (context != null)
                    {
                        // Fetching lists and enumerating sites run concurrently. WhenAll waits for
                        // both, and an exception from either one reaches the catch below.
                        await Task.WhenAll(this.FetchListsAsync(context.Web, context.Web.Url, isRoot), this.EnumerateSites(context.Web, isRoot));

                    }
                }
            }
            catch (Exception ex)
            {
                // Unlike the other handlers, this one logs with Guid.Empty as its identifier.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.strSharePointExplorer, Resources.msgErrorGetChildItems, ex.Message);
            }
            finally
            {
                // Clears the loading message even if loading fails.
                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
        }
    }
}
