/*
 * Fills explorer view-model state for three cases: the items queued for import under a selected
 * target location, a new breadcrumb entry, and a user's personal site.
 * UpdateTargetMigrationItemStatus rebuilds the selected item's target URL, matches it against the
 * migration view model's ImportItems and adds each match to SharePointItems as an Other-category
 * entry. UpdateCurrentBreadCrumb copies an item into a breadcrumb model with the next index, then
 * asks the breadcrumb view model to extend its navigation stack. GetUserItemInMultiWebApplication
 * stores the user in UserItem and, when the personal site is not ready, enqueues its creation and
 * starts a two-second timer whose ticks run GetUserDetails for whoever is in UserItem until the
 * state is active. Each method is async void and catches and logs its own exceptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core;
using System.ComponentModel;
using Pelvera.DocKIT.Core.SharePoint;
using System.Windows;
using Pelvera.DocKIT.Core.Settings;
using System.Windows.Threading;
using Pelvera.DocKIT.Core.Logging;
using System.Threading.Tasks;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Utilities;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        #region Private Members

        async private void UpdateTargetMigrationItemStatus(SharePointItemModel targetItem)
        {
            try
            {
                // The work runs on a thread-pool task, so any exception thrown inside, such as
                // from Substring below, surfaces at this await and is logged by the catch instead
                // of reaching the caller.
                await Task.Run(async () =>
                {
                    ItemsToImportModel importItemToUpdate = new ItemsToImportModel();
                    importItemToUpdate.TargetPath = string.Empty;
                    // Sites and subsites add nothing, and their target path stays empty.
                    if (targetItem.ItemCategory != SharePointItemCategory.Site && targetItem.ItemCategory != SharePointItemCategory.SubSite)
                    {
                        string currentWeb = string.Empty;
                        string currentLibraryRelativeUrl = string.Empty;
                        string targetLibraryRelativeUrl = string.Empty;

                        // currentWeb is the absolute web URL without a trailing slash, and
                        // currentLibraryRelativeUrl is its server-relative URL without the leading
                        // slash; the latter is used only for its length when splitting target
                        // URLs.
                        currentWeb = _sharePointExplorerViewModel._currentOnlineContext.Web.Url.TrimEnd('/');
                        currentLibraryRelativeUrl = _sharePointExplorerViewModel._currentOnlineContext.Web.ServerRelativeUrl.TrimStart('/');

                        if (targetItem.ItemCategory == SharePointItemCategory.List)
                        {
                            var targetSiteUrl = targetItem.SiteUrl;
                            // ListGuid must parse as a Guid, or the constructor throws and the
                            // catch logs it.
                            string targetListUrl = (await _sharePointExplorerViewModel.GetTargetServerRelativeUrl(_sharePointExplorerViewModel._currentOnlineContext, new Guid(targetItem.ListGuid), targetSiteUrl)).TrimStart('/').TrimEnd('/');

                            // The trimmed target URL is split at the length of the current web's
                            // relative URL and the halves are rejoined with one slash. Example:
                            // current "/sites/a" gives length 7, and target "/sites/a/Docs/" trims
                            // to "sites/a/Docs", splits into "sites/a" and "/Docs", and rejoins as
                            // "sites/a/Docs". A target shorter than 7 characters makes Substring
                            // throw, ending the method through the catch.
                            targetLibraryRelativeUrl = targetListUrl.Substring(0, currentLibraryRelativeUrl.Length);
                            string targetFileRelativeUrl = targetListUrl.Substring(currentLibraryRelativeUrl.Length);

                            targetLibraryRelativeUrl = string.Format(@"{0}/{1}", targetLibraryRelativeUrl.TrimStart('/').TrimEnd('/'), targetFileRelativeUrl.TrimStart('/').TrimEnd('/'));
                        }
                        else
                        {
                            // Non-list items use their own ServerRelativeUrl with the same
                            // split-and-rejoin.
                            var targetServerRelativeUrl = targetItem.ServerRelativeUrl.TrimStart('/').TrimEnd('/');
                            targetLibraryRelativeUrl = targetServerRelativeUrl.Substring(0, currentLibraryRelativeUrl.Length);

                            string targetFileRelativeUrl = targetServerRelativeUrl.Substring(currentLibraryRelativeUrl.Length);
                            targetLibraryRelativeUrl = string.Format(@"{0}/{1}", targetLibraryRelativeUrl.TrimStart('/').TrimEnd('/'), targetFileRelativeUrl.TrimStart('/').TrimEnd('/'));
                        }
                        // This combined URL is the value the queued items' TargetPath values are
                        // compared with below.
                        importItemToUpdate.TargetPath = BuildTargetUrl(currentWeb, targetLibraryRelativeUrl);

                        // Null or empty ImportItems adds nothing.
                        if (_sharePointExplorerViewModel._sharePointMigrationViewModel.ImportItems != null && _sharePointExplorerViewModel._sharePointMigrationViewModel.ImportItems.Count > 0)
                        {
                            // The match ignores case and trailing slashes on both sides, so
                            // ".../Docs/" and ".../docs" are treated as the same target.
                            var filleredImportItems = _sharePointExplorerViewModel._sharePointMigrationViewModel.ImportItems.Where(a => string.Equals(a.TargetPath.TrimEnd('/'), importItemToUpdate.TargetPath.TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase));
                            foreach (ItemsToImportModel item in filleredImportItems)
                            {
                                var sharePointItem = new SharePointItemModel();
                                // List migrations build the entry from the queued item's strings
                                // alone; other job types read file details through
                                // FileSystemInfoCache.
                                if (_sharePointExplorerViewModel._sharePointMigrationViewModel._settings.MigrationJobType == JobType.ListMigration)
                                {
                                    if(item.FileName == null)
                                    {
                                        // Falls back to the text after the last backslash of
                                        // FilePath, so "C:\in\a.txt" gives "a.txt"; with no
                                        // backslash LastIndexOf returns -1 and the whole path is
                                        // used.
                                        int position = item.FilePath.LastIndexOf(@"\");
                                        string fileName = item.FilePath.Substring(position + 1);
                                        sharePointItem.DisplayName = fileName;
                                    }
                                    else
                                    {
                                        sharePointItem.DisplayName = item.FileName;
                                    }
                                    sharePointItem.ItemCategory = SharePointItemCategory.Other;
                                    sharePointItem.SourceUrl = item.FilePath;
                                    sharePointItem.TargetUrl = item.TargetPath;
                                }
                                else
                                {
                                    FileSystemInfoCache itemInfo = new FileSystemInfoCache(item.FilePath, System.IO.FileAttributes.Normal);
                                    sharePointItem.DisplayName = itemInfo.Name;
                                    sharePointItem.ItemCategory = SharePointItemCategory.Other;
                                    sharePointItem.SourceUrl = itemInfo.FullName;
                                    sharePointItem.TargetUrl = item.TargetPath;

                                    // Date and time use the current culture's short patterns,
                                    // joined by a space.
                                    sharePointItem.LastItemModifiedDate = itemInfo.LastWriteTime.ToShortDateString() + " " + itemInfo.LastWriteTime.ToShortTimeString();
                                    // The icon is set on the UI dispatcher, and awaiting the
                                    // operation means it is assigned before the entry is added.
                                    await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                                    {
                                        sharePointItem.Icon = FileIconCache.GetFileImage(item.FilePath);
                                    }));
                                }

                                // This Add runs inside the Task.Run body, not through the
                                // dispatcher, once per matching import item.
                                _sharePointExplorerViewModel.SharePointItems.Add(sharePointItem);
                            }
                        }
                    }
                });
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, under a new Guid for each entry.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ApplicationConstants.SHAREPOINTEXPLORERLISTVIEWMODEL, ApplicationConstants.UPDATETARGETMIGRATIONSTATUS, ex.Message);
            }

        }
        async private void UpdateCurrentBreadCrumb(SharePointItemModel item)
        {
            try
            {
                SharePointBreadCrumbTreeItemDataModel breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel();
                // User entries are labelled with UserName; every other category uses DisplayName.
                breadCrumbItem.DisplayName = item.ItemCategory == SharePointItemCategory.User ? item.UserName : item.DisplayName;
                breadCrumbItem.InternalName = item.InternalName;
                breadCrumbItem.ItemCategory = item.ItemCategory;
                breadCrumbItem.ListGuid = item.ListGuid;
                breadCrumbItem.SiteUrl = item.SiteUrl;
                breadCrumbItem.ServerRelativeUrl = item.ServerRelativeUrl;
                breadCrumbItem.Icon = item.Icon;
                breadCrumbItem.LastItemModifiedDate = item.LastItemModifiedDate;
                breadCrumbItem.UserID = item.UserID;
                breadCrumbItem.UserName = item.UserName;
                breadCrumbItem.LoginName = item.LoginName;
                breadCrumbItem.PersonalUrl = item.PersonalUrl;
                // The first entry gets index 0; later ones get one more than the last entry's
                // index, so indices 0, 1, 2 give 3. The value follows the last entry, not the
                // count.
                if (_sharePointExplorerViewModel.SharePointBreadCrumbItems.Count == 0)
                {
                    breadCrumbItem.SelectedIndex = _sharePointExplorerViewModel.SharePointBreadCrumbItems.Count;
                }
                else
                {
                    var lastItem = _sharePointExplorerViewModel.SharePointBreadCrumbItems.Select(a => a.SelectedIndex).LastOrDefault();
                    lastItem = lastItem + 1;
                    breadCrumbItem.SelectedIndex = lastItem;
                }
                // CurrentBreadCrumbItem and the collection are both updated before
                // AddNavigationStackItems is awaited.
                _sharePointExplorerViewModel.CurrentBreadCrumbItem = breadCrumbItem;
                _sharePointExplorerViewModel.SharePointBreadCrumbItems.Add(breadCrumbItem);
                await _sharePointExplorerViewModel.BreadCrumbViewModel.AddNavigationStackItems();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ApplicationConstants.SHAREPOINTEXPLORERLISTVIEWMODEL, ApplicationConstants.UPDATECURRENTBREADCRUMB, ex.Message);
            }
        }
        async private void GetUserItemInMultiWebApplication(SharePointItemModel item, SPOnlineClaimsContext ParentCliamsContext)
        {
            try
            {
                // PrepareUserItemsLoading runs on the UI dispatcher and completes before UserItem
                // is set.
                await Application.Current.Dispatcher.BeginInvoke((Action)PrepareUserItemsLoading);
                // UserItem is the state the timer callback reads, so a later call replaces it and
                // any timer still running then polls for the new user.
                UserItem = item;
                SPOnlineClaimsContext.PersonalSiteInformation personalSiteInternalInformation = await ParentCliamsContext.GetPersonalSiteInformation(item.LoginName);
                // A null result ends the method with nothing logged or loaded.
                if (personalSiteInternalInformation != null)
                {
                    // Empty, NotCreated and IncompleteData are treated as not yet provisioned; the
                    // comparisons are case-sensitive.
                    if (string.IsNullOrWhiteSpace(personalSiteInternalInformation.State) || personalSiteInternalInformation.State == "NotCreated" || personalSiteInternalInformation.State == "IncompleteData")
                    {
                        // Mainly we have to create the user one drive...
                        ParentCliamsContext.CreatePersonalSiteEnqueue(item.LoginName);
                        if (onedriveSchedulerTimer != null)
                        {
                            onedriveSchedulerTimer.Stop();
                        }
                        // A new timer with a single tick handler is created for each request, so
                        // handlers do not accumulate on one timer.
                        onedriveSchedulerTimer = new DispatcherTimer();
                        onedriveSchedulerTimer.Interval = new TimeSpan(0, 0, 2);
                        onedriveSchedulerTimer.Tick += delegate
                        {
                            GetUserDetails();
                        };
                        // GetUserDetails stops this timer once the state equals ACTIVE, and polling
                        // for a later user also stops it. Any other state keeps it polling.
                        onedriveSchedulerTimer.Start();
                    }
                    else if (personalSiteInternalInformation.State == "Error")
                    {
                        // Personal Site with error state. We are not able to get the site information  right now.
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ApplicationConstants.SHAREPOINTEXPLORERLISTVIEWMODEL, ApplicationConstants.GETUSERITEM, ApplicationConstants.MENTIONUSERWITHSTATUS, item.LoginName, personalSiteInternalInformation.State, personalSiteInternalInformation.Url);
                    }
                    else
                    {
                        // Any other state, such as an active one, loads the personal sites at once
                        // without polling.
                        FillUserPersonalSites(UserItem);
                    }
                    
                }
            }
            catch (Exception ex)
            {
                // The stack trace is appended to the method-name constant, and the message is
                // logged separately.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ApplicationConstants.SHAREPOINTEXPLORERLISTVIEWMODEL, ApplicationConstants.GETUSERITEMINMULTIWEBAPPLICATION + ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Tick handler for the polling timer; it queries the personal site through
        /// _currentOnlineContext, not the parent claims context used to enqueue creation, using the
        /// login held in UserItem.
        /// </summary>
        async private void GetUserDetails()
        {
            try
            {
                SPOnlineClaimsContext.PersonalSiteInformation personalSiteInformation = await _currentOnlineContext.GetPersonalSiteInformation(UserItem.LoginName);
                // LoadingMsg is set on every tick, whatever state comes back.
                _sharePointExplorerViewModel.LoadingMsg = ApplicationConstants.CHECKING;
                // State is compared with ordinal, case-sensitive Equals; a null State throws, the
                // catch logs it and the timer keeps ticking, as it does after any other failure.
                if (personalSiteInformation.State.Equals(ApplicationConstants.ACTIVE))
                {
                    onedriveSchedulerTimer.Stop();
                    // The timer is stopped before loading, so a slow load is not restarted by the
                    // next tick.
                    FillUserPersonalSites(UserItem);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ApplicationConstants.SHAREPOINTEXPLORERLISTVIEWMODEL, ApplicationConstants.ONEDRIVECREATE, ex.Message);
            }
        }
        #endregion
    }
}
