/*
 * Builds the job-history rows for every item chosen for import. A site or subsite item becomes one
 * row per matching subsite record. Any other item becomes one list row, and its status comes from
 * saved statistics, project history and the list's own status. Each row is added on the UI
 * dispatcher, first to Items or Lists and then to HistoryDetails once its status is set. It reads
 * _itemsToImport, _subSitesInfos, _allListInfos, _jobHistoryTimeStampFolderPath and _jobName, so
 * these must be filled before the call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.DocKIT.UX.Model;
using Microsoft.Win32;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using System.Windows;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Core.Azure;
using System.Threading.Tasks;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class UsersHistoryViewModel : ViewModelBase
    {
        /// <summary>
        /// Each dispatcher add is awaited, so rows reach the collections in the same order as
        /// _itemsToImport before the next item is processed.
        /// </summary>
        public async Task LoadingProcess()
        {
            try
            {
                // The loading message stays visible for the whole run and is cleared at the end,
                // whether the run succeeds or fails.
                LoadingMsg = Translation.GETNEXTJOBHISTORY;
                foreach (var importItem in _itemsToImport)
                {
                    if (importItem.SourceItemCategory == SharePointItemCategory.Site ||
                            importItem.SourceItemCategory == SharePointItemCategory.SubSite)
                    {
                        // Subsite records are matched to the import item by WebId, ignoring case.
                        // No match yields no row for that item, and several matches yield one row
                        // each.
                        foreach (var site in _subSitesInfos.Where(x => x.WebId.Equals(importItem.SourceItemIdentity, StringComparison.InvariantCultureIgnoreCase)))
                        {
                            // new Guid throws FormatException on a malformed WebId, which
                            // aborts the whole loop through the outer catch.
                            var siteInfo = _allListInfos.FirstOrDefault(x => x.WebId == new Guid(site.WebId) && x.IsRootWeb);
                            // Only the root-web list info is used to supply the URLs, and it may
                            // be missing.
                            var item = new UsersHistoryModel();

                            item.Type = UserType.SPO;
                            item.UserID = site.TargetWebId.ToString();
                            item.UserName = site.WebTitle;
                            item.SiteName = site.WebTitle;
                            // TargetWebId is parsed into both WebID and ListID, so a malformed
                            // target id also throws and ends the run.
                            item.WebID = new Guid(site.TargetWebId);
                            item.SourceWebUrl = siteInfo == null ? null : siteInfo.SourceWebUrl;
                            item.SourceConcatenatedUrl = siteInfo == null ? null : siteInfo.SourceConcatenatedUrl;
                            // With no root-web info, Url becomes an empty string while both source
                            // URLs become null.
                            item.Url = siteInfo == null ? string.Empty : siteInfo.WebUrl;
                            item.ListID = new Guid(site.TargetWebId);
                            item.ItemType = ItemType.Site;
                            item.ItemTypeText = Translation.ITEM_SITE;
                            // The row is shown in Items before its status is worked out. The same
                            // instance is later added to HistoryDetails, so later changes show in
                            // both places.
                            await Application.Current.Dispatcher.BeginInvoke((System.Action)(() =>
                            {
                                Items.Add(item);
                            }));

                            // Completed is the default, so a site status matching none of the
                            // checks below still shows as completed.
                            item.Status = Translation.JOBHISTORYSTATUSCOMPLETED;

                            if (string.Equals(site.Status, Translation.JOBHISTORYSTATUSCOMPLETED, StringComparison.InvariantCultureIgnoreCase) ||
                                string.Equals(site.Status, Translation.COMPLETED, StringComparison.InvariantCultureIgnoreCase))
                            {
                                item.Status = Translation.JOBHISTORYSTATUSCOMPLETED;
                            }
                            else if (string.Equals(site.Status, Translation.WITH_IGNORED, StringComparison.InvariantCultureIgnoreCase))
                            {
                                item.Status = Translation.JOBHISTORYSTATUSWITHIGNORE;
                            }
                            else if (string.Equals(site.Status, Translation.WITH_ERROR, StringComparison.InvariantCultureIgnoreCase))
                            {
                                // An errored site shows no Url or TargetUrl.
                                item.Status = Translation.WITH_ERROR;
                                item.Url = string.Empty;
                                item.TargetUrl = string.Empty;
                            }
                            if (!string.IsNullOrWhiteSpace(item.Remarks))
                            {
                                item.Status = string.Format("{0}: '{1}'", item.Status, item.Remarks);
                            }
                            await Application.Current.Dispatcher.BeginInvoke((System.Action)(() =>
                            {
                                //add to History listview
                                HistoryDetails.Add(item);
                            }));
                        }
                    }
                    else if (_allListInfos != null)
                    {
                        // The list info is looked up by SourceListID first, then by ItemIdentity.
                        // An item matching neither produces no row and is skipped without logging.
                        var item = _allListInfos.FirstOrDefault(x => x.SourceListID == importItem.SourceItemIdentity);
                        if (item == null)
                        {
                            item = _allListInfos.FirstOrDefault(x => x.ItemIdentity == importItem.SourceItemIdentity);
                            if (item == null)
                            {
                                continue;
                            }
                        }
                        // Per-list output sits under the timestamp folder, then the lists folder,
                        // then the web id, then the list id. The statistics file there is
                        // optional.
                        var folderPath = Path.Combine(_jobHistoryTimeStampFolderPath, Translation.LISTSFOLDER, item.WebId.ToString(), item.ListId.ToString());
                        var statisticsPath = Path.Combine(folderPath, Translation.LISTSTATISTICSXML);
                        ListMigrationStatistics statistics = null;
                        if (File.Exists(statisticsPath))
                        {
                            statistics = await XmlSerializationManager<ListMigrationStatistics>.DeserializeAsync(statisticsPath);
                        }

                        var listitem = new UsersHistoryModel();

                        listitem.Type = UserType.SPO;
                        listitem.ItemType = ItemType.List;
                        listitem.UserID = item.ListId.ToString();
                        listitem.FilePath = folderPath;
                        listitem.UserName = item.ListTitle;
                        // Without statistics, the file, size and item totals are empty strings,
                        // not zero.
                        listitem.TotalFiles = statistics == null ? string.Empty : statistics.TotalFiles.ToString();
                        listitem.TotalSize = statistics == null ? string.Empty :
                            FileProperties.GetFileSizeFromBytes(statistics.TotalSize);
                        listitem.SiteName = item.WebTitle;
                        listitem.WebID = item.WebId;
                        listitem.Url = item.WebUrl;
                        listitem.ServerRelativeUrl = item.ListUrl;
                        listitem.ListID = item.ListId;
                        listitem.SourceWebUrl = item.SourceWebUrl;
                        listitem.SourceConcatenatedUrl = item.SourceConcatenatedUrl;
                        listitem.TotalItems = statistics == null ? string.Empty : statistics.TotalItems.ToString();
                        listitem.TargetUrl = item.TargetUrl;
                        // The list row joins Lists before its status is set, as with site rows.
                        await Application.Current.Dispatcher.BeginInvoke((System.Action)(() =>
                        {
                            Lists.Add(listitem);
                        }));

                        listitem.SourceListID = item.SourceListID;
                        listitem.SourceListBaseType = item.SourceListBaseType;

                        string tempStatus = string.Empty;

                        //mapping status to display on UX

                        var historyItem = await GetProjectHistoryDetailsAsync(listitem.FilePath, _jobName, listitem.UserName, listitem);
                        // Errors take precedence over ignored files. For example, TotalErrors 0,
                        // TotalFilesIgnored 3 and ErrorsCount "2" ends as "With Error". A
                        // non-numeric ErrorsCount makes Convert.ToInt64 throw, and the outer catch
                        // then ends the whole run.
                        if (historyItem != null)
                        {
                            if (historyItem.TotalErrors > 0)
                            {
                                tempStatus = "With Error";
                            }
                            else if (historyItem.TotalFilesIgnored > 0)
                            {
                                tempStatus = Translation.JOBHISTORYSTATUSWITHIGNORE;
                            }
                            if (!string.IsNullOrWhiteSpace(historyItem.ErrorsCount) && Convert.ToInt64(historyItem.ErrorsCount) > 0)
                            {
                                tempStatus = "With Error";
                            }
                        }

                        // The list's own status is mapped only when the history gave no error or
                        // ignored result. An unrecognised value leaves tempStatus empty.
                        if (string.IsNullOrWhiteSpace(tempStatus))
                        {
                            if (string.Equals(item.Status, Translation.JOBHISTORYSTATUSCOMPLETED, StringComparison.InvariantCultureIgnoreCase) ||
                                string.Equals(item.Status, Translation.COMPLETED, StringComparison.InvariantCultureIgnoreCase))
                            {
                                tempStatus = Translation.JOBHISTORYSTATUSCOMPLETED;
                            }
                            else if (string.Equals(item.Status, Translation.WITH_IGNORED, StringComparison.InvariantCultureIgnoreCase))
                            {
                                tempStatus = Translation.JOBHISTORYSTATUSWITHIGNORE;
                            }
                            else if (string.Equals(item.Status, Translation.WITH_ERROR, StringComparison.InvariantCultureIgnoreCase))
                            {
                                tempStatus = Translation.WITH_ERROR;
                                listitem.TargetUrl = string.Empty;
                            }
                        }

                        // When there is no statistics file, the raw list status replaces whatever
                        // was derived, including a "With Error" taken from history.
                        if (statistics == null)
                        {
                            tempStatus = item.Status;
                        }

                        // An empty result falls back to the unmapped list status.
                        if (string.IsNullOrWhiteSpace(tempStatus))
                        {
                            listitem.Status = item.Status;
                        }
                        else
                        {
                            listitem.Status = tempStatus;
                        }

                        // Remarks are appended in quotes. For example, status S with remarks R
                        // becomes "S: 'R'".
                        if (!string.IsNullOrWhiteSpace(item.Remarks))
                        {
                            listitem.Status = string.Format("{0}: '{1}'", listitem.Status, item.Remarks);
                        }
                        await Application.Current.Dispatcher.BeginInvoke((System.Action)(() =>
                        {
                            //add to History listview
                            HistoryDetails.Add(listitem);
                        }));
                    }
                }
                // The list statistics load only after every item has been processed. An exception
                // on any item skips this step.
                await LoadListMigrationStatistics();
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, under an empty Guid. Rows added before the
                // failure stay in the collections.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Translation.JOBMONITOR, Translation.EXCEPTION_WHILE_LOADING_HISTORY_DETAILS, ex.Message);
            }
            // This line runs after both success and a caught failure, so the loading indicator
            // always clears.
            LoadingMsg = string.Empty;
        }
    }
}
