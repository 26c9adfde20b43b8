/*
 * Builds the rows of a migration history grid for one selected site and appends them to
 * UserHistoryItems. Child-site rows come first, then one row per list of that site, and then
 * replication audit values are bound. List rows take their totals from a JobHistory.xml file under
 * the job-history folder, and their status from a details view model, the list's stored status and
 * its remarks. The methods share _allListInfos, _subSitesInfos, _jobHistoryTimeStampFolderPath,
 * _jobName, ViewCategory and LoadingMsg. They only append to UserHistoryItems, always on the UI
 * dispatcher.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class UsersHistoryViewModel : ViewModelBase
    {
        /// <summary>
        /// Fills the history grid for siteInfo by running its three loaders one after another, each
        /// awaited before the next starts.
        /// </summary>
        public async Task RetrieveHistoryAsync(SubSiteInfo siteInfo)
        {
            try
            {
                // Site rows load before list rows, so child sites come first in UserHistoryItems.
                // Each loader catches its own exceptions, so a failure in one still lets the next
                // run.
                await RetrieveHistoryRecordAsync(siteInfo);
                await RetrieveListHistoryAsync(siteInfo);
                await BindReplicationAuditValues(siteInfo);

            }
            catch (Exception ex)
            {
                // The outer catch logs only the exception message, with an empty Guid, so the
                // stack trace is lost. It mainly sees errors from the audit binding.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "RetrieveHistoryAsync", string.Empty, ex.Message);
            }
        }
        /// <summary>
        /// Adds one List row for each list in _allListInfos that belongs to siteInfo's target web.
        /// Rows with a JobHistory.xml file get real totals and a target URL; rows without one get
        /// blank totals. Both kinds work out their status the same way.
        /// </summary>
        private async Task RetrieveListHistoryAsync(SubSiteInfo siteInfo)
        {
            LoadingMsg = string.Format("loading history...");
            try
            {
                // The Guid is parsed from TargetWebId for every element. A value that is not a
                // GUID throws on the first list, and the catch below ends the whole loop.
                foreach (var list in _allListInfos.Where(a => a.WebId == new Guid(siteInfo.TargetWebId)))
                {
                    ProjectHistoryDetailsViewModel vm = null;
                    // The folder is <_jobHistoryTimeStampFolderPath>\<AzureJobHistory
                    // name>\<target web id>\<list id>, and JobHistory.xml sits inside it. FilePath
                    // stores the folder, not the file.
                    var timestampfolderpath = Path.Combine(_jobHistoryTimeStampFolderPath, Constants.ApplicationNames.AzureJobHistory, siteInfo.TargetWebId.ToString(), list.ListId.ToString());
                    var jobhistoryPath = Path.Combine(timestampfolderpath, "JobHistory.xml");
                    var UserHistorymodel = new UsersHistoryModel();

                    // Only this branch reads the statistics file and sets TargetUrl; the else
                    // branch fills the same identity fields with placeholder totals.
                    if (File.Exists(jobhistoryPath))
                    {
                        UserHistorymodel.Type = UX.Model.UserType.SPO;
                        UserHistorymodel.ItemType = ItemType.List;
                        UserHistorymodel.UserID = list.ListId.ToString();
                        UserHistorymodel.FilePath = timestampfolderpath;
                        UserHistorymodel.UserName = list.ListTitle;

                        // A null result is tolerated. It gives TotalFiles "", TotalItems "0" and
                        // TotalSize "", and it also triggers the status replacement further down.
                        var result = await XmlSerializationManager<ListMigrationStatistics>.DeserializeAsync(jobhistoryPath);
                        ListMigrationStatistics jobhistory = result;
                        var totalFiles = jobhistory?.TotalFiles;
                        long totalItems = jobhistory == null ? 0L : jobhistory.TotalItems;
                        var totalSize = jobhistory == null ? string.Empty : FileProperties.GetFileSizeFromBytes(jobhistory.TotalSize);
                        // TotalFiles becomes "" when no count is known, while TotalItems falls
                        // back to "0". A grid can therefore show a blank file count next to a zero
                        // item count.
                        UserHistorymodel.TotalFiles = totalFiles.HasValue ? totalFiles.Value.ToString() : string.Empty;
                        UserHistorymodel.TotalItems = totalItems.ToString();
                        UserHistorymodel.TotalSize = totalSize;

                        UserHistorymodel.SiteName = list.WebTitle;
                        UserHistorymodel.WebID = list.WebId;
                        UserHistorymodel.Url = list.WebUrl;
                        UserHistorymodel.ServerRelativeUrl = list.ListUrl;
                        UserHistorymodel.ListID = list.ListId;

                        UserHistorymodel.SourceWebUrl = list.SourceWebUrl;
                        UserHistorymodel.SourceListID = list.SourceListID;
                        UserHistorymodel.SourceListBaseType = list.SourceListBaseType;
                        UserHistorymodel.SourceConcatenatedUrl = new Uri(new Uri(UserHistorymodel.SourceWebUrl), list.SourceListUrl).OriginalString;
                        UserHistorymodel.TargetUrl = new Uri(new Uri(UserHistorymodel.Url), UserHistorymodel.ServerRelativeUrl).OriginalString;

                        // The row is added on the UI thread, and awaiting BeginInvoke waits until
                        // the Add has run. Status is set only after this, on an object that is
                        // already in the collection.
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            UserHistoryItems.Add(UserHistorymodel);
                           
                        }));


                        string status = string.Empty;
                        // The model itself is passed along with the folder, job name and list
                        // title. A null result skips straight to the stored-status fallback.
                        vm = await GetProjectHistoryDetailsAsync(UserHistorymodel.FilePath, _jobName, UserHistorymodel.UserName, UserHistorymodel);

                        // Errors win over ignored files. For example, TotalErrors 0 and
                        // TotalFilesIgnored 3 gives SITE_COMPLETED, but an ErrorsCount of "2" then
                        // overrides that with LIST_COMPLETED_WITH_ERRORS.
                        if (vm != null)
                        {
                            if (vm.TotalErrors > 0)
                            {
                                status = AzureMigrationProcessHistoryStatus.LIST_COMPLETED_WITH_ERRORS;
                            }
                            else if (vm.TotalFilesIgnored > 0)
                            {
                                status = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
                            }
                            // Convert.ToInt64 throws on a non-numeric ErrorsCount, which ends the
                            // loop through the catch. Whitespace or empty counts are skipped.
                            if (!string.IsNullOrWhiteSpace(vm.ErrorsCount))
                            {
                                if (Convert.ToInt64(vm.ErrorsCount) > 0)
                                {
                                    status = AzureMigrationProcessHistoryStatus.LIST_COMPLETED_WITH_ERRORS;
                                }
                            }
                        }
                        // Runs only when the details gave no status. The list's stored status is
                        // compared case-insensitively: Waiting or in-progress maps to Waiting,
                        // completed maps to SITE_COMPLETED, and Stopped also clears TargetUrl. Any
                        // other value leaves status empty.
                        if (string.IsNullOrWhiteSpace(status))
                        {
                            if (string.Equals(list.Status, HistoryStatus.Waiting, StringComparison.InvariantCultureIgnoreCase) || string.Equals(list.Status, HistoryStatus.MigrationInprogress, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = HistoryStatus.Waiting;
                            }
                            else if (string.Equals(list.Status, HistoryStatus.MIgrationCompleted, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
                            }
                            else if (string.Equals(list.Status, HistoryStatus.Stopped, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = HistoryStatus.Stopped;
                                UserHistorymodel.TargetUrl = string.Empty;
                            }

                            else if (string.Equals(list.Status, HistoryStatus.MigrationInprogress, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = HistoryStatus.Waiting;
                            }
                        }

                    // When the file deserialized to null, or its TotalFiles is null, the status
                    // worked out above is dropped. The model's current Status is used in its
                    // place.
                    if(totalFiles == null)
                        {
                            status = UserHistorymodel.Status;                                                        
                        }
                        // With remarks, status S and remark R become "S(Check History page for
                        // more details) (R)". With a blank S, only the parenthesised text remains.
                        if (string.IsNullOrWhiteSpace(list.Remarks))
                        {
                            UserHistorymodel.Status = status;
                        }
                        else
                        {
                            if (string.IsNullOrWhiteSpace(status))
                                UserHistorymodel.Status = string.Format("(Check History page for more details) ({0})", list.Remarks);
                            else
                                UserHistorymodel.Status = string.Format("{0}(Check History page for more details) ({1})", status, list.Remarks);
                        }

                        jobhistory = null;
                        status = null;

                    }
                    else
                    {
                        // No history file means no totals, so TotalItems is "0" and the other
                        // totals are "". TargetUrl is never set here, so such rows carry no target
                        // link.
                        UserHistorymodel.Type = UX.Model.UserType.SPO;
                        UserHistorymodel.ItemType = ItemType.List;
                        UserHistorymodel.UserID = list.ListId.ToString();
                        UserHistorymodel.FilePath = timestampfolderpath;
                        UserHistorymodel.UserName = list.ListTitle;
                        UserHistorymodel.TotalFiles = string.Empty;
                        UserHistorymodel.TotalItems = (0).ToString();
                        UserHistorymodel.TotalSize = string.Empty;

                        UserHistorymodel.SiteName = list.WebTitle;
                        UserHistorymodel.WebID = list.WebId;
                        UserHistorymodel.Url = list.WebUrl;
                        UserHistorymodel.ServerRelativeUrl = list.ListUrl;
                        UserHistorymodel.ListID = list.ListId;
                        UserHistorymodel.SourceWebUrl = list.SourceWebUrl;
                        UserHistorymodel.SourceListID = list.SourceListID;
                        UserHistorymodel.SourceListBaseType = list.SourceListBaseType;
                        UserHistorymodel.SourceConcatenatedUrl = new Uri(new Uri(UserHistorymodel.SourceWebUrl), list.SourceListUrl).OriginalString;

                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            UserHistoryItems.Add(UserHistorymodel);                           
                        }));
                        string status = string.Empty;
                        // Same status derivation as the file branch, but without the totalFiles
                        // replacement step.
                        vm = await GetProjectHistoryDetailsAsync(UserHistorymodel.FilePath, _jobName, UserHistorymodel.UserName, UserHistorymodel);

                        if (vm != null)
                        {
                            if (vm.TotalErrors > 0)
                            {
                                status = AzureMigrationProcessHistoryStatus.LIST_COMPLETED_WITH_ERRORS;
                            }
                            else if (vm.TotalFilesIgnored > 0)
                            {
                                status = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
                            }
                            if (!string.IsNullOrWhiteSpace(vm.ErrorsCount))
                            {
                                if (Convert.ToInt64(vm.ErrorsCount) > 0)
                                {
                                    status = AzureMigrationProcessHistoryStatus.LIST_COMPLETED_WITH_ERRORS;
                                }
                            }
                        }
                        // Same stored-status fallback as above, including clearing TargetUrl for
                        // Stopped.
                        if (string.IsNullOrWhiteSpace(status))
                        {
                            if (string.Equals(list.Status, HistoryStatus.Waiting, StringComparison.InvariantCultureIgnoreCase) || string.Equals(list.Status, HistoryStatus.MigrationInprogress, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = HistoryStatus.Waiting;
                            }
                            else if (string.Equals(list.Status, HistoryStatus.MIgrationCompleted, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
                            }
                            else if (string.Equals(list.Status, HistoryStatus.Stopped, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = HistoryStatus.Stopped;
                                UserHistorymodel.TargetUrl = string.Empty;
                            }

                            else if (string.Equals(list.Status, HistoryStatus.MigrationInprogress, StringComparison.InvariantCultureIgnoreCase))
                            {
                                status = HistoryStatus.Waiting;
                            }
                        }
                        if (string.IsNullOrWhiteSpace(status))
                        {
                            UserHistorymodel.Status = UserHistorymodel.Status;
                        }
                        else
                        {
                            UserHistorymodel.Status = status;
                        }
                        // The final value is decided here. With no remarks, Status is exactly
                        // status, even when that is empty; with remarks it uses the same combined
                        // format as the file branch.
                        if (string.IsNullOrWhiteSpace(list.Remarks))
                        {
                            UserHistorymodel.Status = status;
                        }
                        else
                        {
                            if (string.IsNullOrWhiteSpace(status))
                                UserHistorymodel.Status = string.Format("(Check History page for more details) ({0})", list.Remarks);
                            else
                                UserHistorymodel.Status = string.Format("{0}(Check History page for more details) ({1})", status, list.Remarks);
                        }
                        status = null;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "RetrieveHistoryAsync", string.Empty, ex.Message);
            }
            // This runs after the catch, so the loading message is cleared even when the loop
            // stopped early.
            LoadingMsg = string.Empty;
        }

        /// <summary>
        /// Adds one Site row for each child site whose ParentWebId matches siteInfo's target web,
        /// compared case-insensitively as strings. Its identity comes from the first list of that
        /// web when one exists, and otherwise from the sub-site record.
        /// </summary>
        private async Task RetrieveHistoryRecordAsync(SubSiteInfo siteInfo)
        {
            LoadingMsg = string.Format("loading history...");
            try
            {
                foreach (var item in _subSitesInfos.Where(a => string.Equals(a.ParentWebId, siteInfo.TargetWebId, StringComparison.InvariantCultureIgnoreCase)))
                {
                    // TargetWebId must parse as a GUID; a bad value throws and ends the loop
                    // through the catch. Only the first matching list is used, and only for
                    // web-level fields.
                    var webID = new Guid(item.TargetWebId);
                    var list = _allListInfos.FirstOrDefault(a => a.WebId == webID);
                    UsersHistoryModel UserHistoryModel = new UsersHistoryModel();

                    UserHistoryModel.Type = UX.Model.UserType.SPO;
                    // For a found list, ListID holds the web id rather than a list id, and
                    // ServerRelativeUrl takes that list's URL.
                    if (list != null)
                    {
                        UserHistoryModel.UserID = list.WebId.ToString();
                        UserHistoryModel.UserName = list.WebTitle;
                        UserHistoryModel.SiteName = list.WebTitle;

                        UserHistoryModel.WebID = list.WebId;
                        UserHistoryModel.Url = list.WebUrl;
                        UserHistoryModel.SourceWebUrl = list.SourceWebUrl;


                        UserHistoryModel.ServerRelativeUrl = list.ListUrl;
                        UserHistoryModel.ListID = list.WebId;
                    }
                    else
                    {
                        // Without a matching list, WebId must be a GUID string, because it is
                        // parsed for both WebID and ListID. ServerRelativeUrl reuses the full
                        // WebUrl.
                        UserHistoryModel.UserID = item.WebId;
                        UserHistoryModel.UserName = item.WebTitle;

                        UserHistoryModel.SiteName = item.WebTitle;

                        UserHistoryModel.WebID = new Guid(item.WebId);
                        UserHistoryModel.Url = item.WebUrl;
                        UserHistoryModel.SourceWebUrl = item.SourceWebUrl;

                        UserHistoryModel.ServerRelativeUrl = item.WebUrl;
                        UserHistoryModel.ListID = new Guid(item.WebId);
                    }
                    UserHistoryModel.ItemType = Model.ItemType.Site;
                    UserHistoryModel.ItemTypeText = "Site";
                    // Waiting is the default, so any stored status other than completed or Stopped
                    // shows as Waiting.
                    UserHistoryModel.Status = HistoryStatus.Waiting;


                    if (string.Equals(item.Status, HistoryStatus.Waiting, StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Status, HistoryStatus.Waiting, StringComparison.InvariantCultureIgnoreCase))
                    {
                        UserHistoryModel.Status = HistoryStatus.Waiting;
                    }

                    else if (string.Equals(item.Status, HistoryStatus.MIgrationCompleted, StringComparison.InvariantCultureIgnoreCase))
                    {
                        UserHistoryModel.Status = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;

                    }
                    else if (string.Equals(item.Status, HistoryStatus.MIgrationCompleted, StringComparison.InvariantCultureIgnoreCase))
                    {
                        UserHistoryModel.Status = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
                    }
                    else if (string.Equals(item.Status, HistoryStatus.Stopped, StringComparison.InvariantCultureIgnoreCase))
                    {
                        UserHistoryModel.Status = HistoryStatus.Stopped;
                        // A stopped site loses its Url, the same way a stopped list loses its
                        // TargetUrl.
                        UserHistoryModel.Url = string.Empty;
                    }



                    // The BitmapImage is created inside the dispatcher callback, so it belongs to
                    // the UI thread that binds to it.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {

                        BitmapImage icon = new BitmapImage(new Uri(Constants.ApplicationIcon.SiteIconPath16));
                        UserHistoryModel.JobType = icon;
                    }));
                    // Site rows are added outside a library's view. In a library's view, the
                    // rows are built but never shown.
                    if (ViewCategory != SPOItemClassification.Library)
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {

                            UserHistoryItems.Add(UserHistoryModel);
                        }));
                    }

                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "RetrieveHistoryAsync", string.Empty, ex.Message);
            }
            // This runs after the catch as well, so the message is cleared whether or not the loop
            // finished.
            LoadingMsg = string.Empty;
        }
    }
}
