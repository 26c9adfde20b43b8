/*
 * Loading steps of the explorer list view model, each run as an awaitable task that logs any
 * exception instead of throwing it. Time-zone mappings and OneDrive users are read once from
 * settings files into shared collections. Opening an item first asks
 * SetContainsOnlyFoldersProperty for a status code, and children are loaded only on a 200. Two
 * methods await an empty or small dispatcher operation so queued UI work, such as breadcrumb
 * updates, runs before the caller continues. LoadRelatedItems fills the list from the context held
 * in the explorer's context container.
 */
#region Namespaces

using Newtonsoft.Json;
using System;
using System.Collections.ObjectModel;
using System.DirectoryServices;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media.Imaging;
using Pelvera.SharePoint.Remoting;
using OneDriveUserAccess = Pelvera.DocKIT.UX.Model.OneDriveUserAccess;
using System.Security;
using SPUIManagement.Wizards.Views;

#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// ViewModel for SP Explorer Lists
    /// </summary>
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        #region Loading function


        public async Task SetTimeZoneSettings()
        {
            try
            {
                // The mappings load only while the collection is empty, so later calls do nothing
                // once it has been filled.
                if (MainViewModel.WebTimeZoneItems.Count == 0)
                {
                    var settings = await TimeZoneMappingSettings.LoadAsync();
                    // A null result leaves the collection empty, and the next call tries the load
                    // again.
                    if (settings != null)
                        MainViewModel.WebTimeZoneItems = new ObservableCollection<TimeZoneMapping>(settings.TimeZoneMappings);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CodeComments.GetMethodName(), CodeComments.LoadTimeZoneSettings, ex.Message);
            }
        }


        /// <summary>
        /// set one drive user on the user credentail updates
        /// </summary>
        /// <returns></returns>
        public async Task SetOneDriveUser()
        {
            try
            {
                // Users are imported only for a migration job with multiple users; any other job
                // type or user type, or null settings, skips the import.
                if (_settings != null && _settings.MigrationJobType == JobType.Migration && _settings.MigrationJobUserType == JobUserType.MultipleUsers)
                {
                    // The file sits in the project's own folder under the projects folder, named
                    // by the project name.
                    OneDriveUserSettings userSettings = await OneDriveUserSettings.LoadAsync(Path.Combine(Product.ProjectsFolderPath, _settings.Name, ProjectSettings.ONEDRIVE_USER_DETAIL_FILE_NAME));
                    // With no file data the method returns before DisplayImportCount, so the shown
                    // count is not refreshed.
                    if (userSettings == null)
                        return;
                    foreach (OneDriveUserDetail user in userSettings.UserDetails)
                    {
                        OneDriveUsersModel oneDriveUser = new OneDriveUsersModel();
                        oneDriveUser.UserID = user.UserID;
                        oneDriveUser.UserName = user.UserName;
                        oneDriveUser.UserAccountName = user.LoginName;
                        oneDriveUser.PersonalUrl = user.PersonalUrl;
                        oneDriveUser.IsGranted = user.IsGranted;

                        // Each user is awaited in turn, so they are added in file order; an empty
                        // list still reaches DisplayImportCount.
                        await AddOneDriveUser(oneDriveUser);
                    }
                    DisplayImportCount();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CodeComments.GetMethodName(), CodeComments.SetOneDriveUser, ex.Message);
            }
        }


        /// <summary>
        /// get the success response message
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public async Task<bool> GetSuccessResponseMessage(SharePointItemModel item)
        {
            try
            {
                // The last breadcrumb entry is the current location; an empty breadcrumb gives
                // null, which falls back to the web's URL.
                string parentUrl = BreadCrumbViewModel.SharePointBreadCrumbItems.Select(p => p.TargetUrl).LastOrDefault();
                if (string.IsNullOrWhiteSpace(parentUrl))
                    parentUrl = _currentOnlineContext.Web.Url;

                int statusCode = await SetContainsOnlyFoldersProperty(item.ServerRelativeUrl, parentUrl, item.ItemCategory.ToString());
                // Only 200 counts as success; any other code returns false and leaves LoadingMsg
                // as it was.
                if (statusCode == 200)
                {
                    _sharePointExplorerViewModel.LoadingMsg = CodeComments.FetchingData;
                    //return true to proceed with loading children 
                    return true;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CodeComments.GetMethodName(), CodeComments.GetSuccessResponseMessage, ex.Message);
                // LoadingMsg is cleared only when an exception is thrown.
                _sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }

            return false;
        }



        /// <summary>
        /// Load site and web details on selection change
        /// </summary>
        /// <returns></returns>
        public async Task SPExplorerSelectionChanged()
        {
            try
            {
                // The count is captured before yielding so the queued check can tell whether the
                // breadcrumb changed meanwhile.
                int count = BreadCrumbViewModel.SharePointBreadCrumbItems.Count;

                // Allow the breadcrumb UI to update
                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    // If another navigation changed the count, e.g. 3 captured and 4 now, the flag
                    // is not set for this outdated selection.
                    if (count == BreadCrumbViewModel.SharePointBreadCrumbItems.Count)
                        IsSPExplorerSelectionChanged = true;
                }));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CodeComments.GetMethodName(), CodeComments.SPExplorerSelectionChanged, ex.Message);
            }

        }

        /// <summary>
        /// Generate model before loading children asynchronously
        /// </summary>
        /// <returns></returns>
        public async Task AddModelAsync()
        {
            try
            {
                //Allows the Load and breadcrumb UI to load before generating children item
                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() => { }));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CodeComments.GetMethodName(), CodeComments.AddModelAsync, ex.Message);
            }
        }

        /// <summary>
        /// Load current web details
        /// </summary>
        /// <returns></returns>
        public async Task LoadRelatedItems()
        {
            try
            {
                SPClaimsContext spContext = _sharePointExplorerViewModel._spContextContainer._spContext;
                // Without a context container context nothing is loaded and no error is logged.
                if (spContext != null)
                {
                    // The web entry is added before its lists are fetched, so the web comes ahead
                    // of its lists.
                    await AddWeb(spContext.Web, true);
                    await FetchListsAsync(spContext.Web, spContext.Web.Url, true);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CodeComments.GetMethodName(), CodeComments.LoadRelatedItems, ex.Message);
            }
        }

        #endregion
    }
}
