/*
 * Loads the migration history of one site's lists so the history view can show it. The list rows
 * for a site's WebId come from the shared SQLite `_connection`. Each list's statistics XML is read
 * from a folder under `_jobHistoryTimeStampFolderPath`. A `UsersHistoryModel` row is built per
 * list and added to `_allUserHistoryItems`, and to `UserHistoryItems` when `isSelectedSite` is
 * true and `ViewCategory` is not Library. `BindHistoryValuesFromSPOSiteAsync` is the public entry
 * and runs three steps in order on a thread-pool thread: the XML details,
 * `BindListHistoryValuesAsync`, then the audit log load.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Windows;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class UsersHistoryViewModel : ViewModelBase
    {
        /// <summary>
        /// Returns the deserialized statistics in the order the query returned the lists. A list
        /// with no details file on disk is skipped without a row or a log entry, so an empty query
        /// result or a missing backup folder yields an empty list.
        /// </summary>
        private async Task<List<ListMigrationStatistics>> GetUserHistoryDetailsFromXMLAsync(SPOListInformationModel siteInfo, bool isSelectedSite)
        {
            List<ListMigrationStatistics> statsList = new List<ListMigrationStatistics>();
            List<SPOListInformationModel> listInfo = await GetListIDforSelectedSite(siteInfo);
            foreach (SPOListInformationModel item in listInfo)
            {
                // The folder is the timestamp folder, then the backup sub path, then the web id
                // and the list id as Guid strings. `FilePath` on the row stores this folder, not
                // the details file inside it.
                string filePathHistory = Path.Combine(_jobHistoryTimeStampFolderPath, CommonAppSettings.BackUpXMLSubPath, siteInfo.WebId.ToString(), item.ListId.ToString());
                string filePath = Path.Combine(filePathHistory, CommonAppSettings.BackUpDetailsFile);
                if (File.Exists(filePath))
                {
                    ListMigrationStatistics listStatistics = await XmlSerializationManager<ListMigrationStatistics>.DeserializeAsync(filePath);
                    statsList.Add(listStatistics);

                    // `TotalItems` is files plus folders, so 120 files and 8 folders give "128",
                    // while `TotalFiles` stays "120". Both absolute URLs are built by resolving
                    // the list URL against the web URL. A list URL that starts with "/" therefore
                    // replaces the whole path of the web URL. The `Uri` constructor throws if
                    // `SourceWebUrl` or `WebUrl` is not absolute, and that exception leaves this
                    // method.
                    UsersHistoryModel usersHistoryModel = new UsersHistoryModel
                    {
                        Type = UserType.SPO,
                        ItemType = ItemType.List,
                        UserID = item.ListId.ToString(),
                        FilePath = filePathHistory,
                        UserName = item.ListTitle,
                        TotalFiles = listStatistics.TotalFiles.ToString(),
                        TotalItems = (listStatistics.TotalFiles + listStatistics.TotalFolders).ToString(),
                        TotalSize = FileProperties.GetFileSizeFromBytes(listStatistics.TotalSize),
                        SiteName = item.WebTitle,
                        WebID = item.WebId,
                        Url = item.WebUrl,
                        ServerRelativeUrl = item.ListUrl,
                        ListID = item.ListId,
                        SourceWebUrl = item.SourceWebUrl,
                        SourceConcatenatedUrl = new Uri(new Uri(item.SourceWebUrl), item.SourceListUrl).OriginalString,
                        TargetUrl = new Uri(new Uri(item.WebUrl), item.ListUrl).OriginalString
                    };

                    // DateTime.MinValue marks a run that never recorded a start, so StartTime
                    // stays unset rather than showing year one. The value is converted to UTC
                    // to match its label.
                    if (listStatistics.StartTime != DateTime.MinValue)
                    {
                        usersHistoryModel.StartTime = $"{listStatistics.StartTime.ToUniversalTime().ToShortDateString()} (UTC) {listStatistics.StartTime.ToUniversalTime().ToShortTimeString()}";
                    }
                    if (listStatistics.EndTime != DateTime.MinValue)
                    {
                        usersHistoryModel.EndTime = $"{listStatistics.EndTime.ToUniversalTime().ToShortDateString()} (UTC) {listStatistics.EndTime.ToUniversalTime().ToShortTimeString()}";
                    }
                    // Every row goes to `_allUserHistoryItems`, but the displayed collection gets
                    // it only for the selected site and only when `ViewCategory` is anything other
                    // than Library.
                    if (isSelectedSite && ViewCategory != SPOItemClassification.Library)
                    {
                        UserHistoryItems.Add(usersHistoryModel);
                    }
                    _allUserHistoryItems.Add(usersHistoryModel);
                }
            }
            return statsList;
        }
        /// <summary>
        /// Builds a new `SiteOrListAuditLogViewModel` on each call from the same folder path and
        /// connection, then loads its log for the site's WebId on a thread-pool thread. The
        /// instance is not stored by this class.
        /// </summary>
        private async Task BindReplicationAuditValues(SPOListInformationModel siteIfoItem)
        {
            await Task.Run(async () =>
            {
                SiteOrListAuditLogViewModel siteOrListAuditLogViewModel = new SiteOrListAuditLogViewModel(_jobHistoryTimeStampFolderPath, _connection);
                await siteOrListAuditLogViewModel.GetUserLogDetailsFromSQLite(siteIfoItem.WebId);
            });
        }

        /// <summary>
        /// Reads one `SPOListInformationModel` per row returned for the site's WebId. Errors are
        /// logged rather than thrown, so callers always get a list back, possibly empty or partial.
        /// </summary>
        private async Task<List<SPOListInformationModel>> GetListIDforSelectedSite(SPOListInformationModel siteInfo)
        {
            List<SPOListInformationModel> spolistInformations = new List<SPOListInformationModel>();
            try
            {
                // The query text is the configured format with the WebId Guid inserted by
                // `string.Format`. The SQL is therefore built as a string, and the same
                // `_connection` is used by the other readers in this class.
                SQLiteCommand _command = new SQLiteCommand(string.Format(CommonAppSettings.SPORepListIDDetailsQueryFormat, siteInfo.WebId), _connection);
                using (DbDataReader _reader = await _command.ExecuteReaderAsync())
                {
                    while (await _reader.ReadAsync())
                    {
                        // A per-row failure, such as a missing column or a value the typed getter
                        // cannot read, is logged and only that row is dropped; reading continues
                        // with the next row.
                        try
                        {
                            SPOListInformationModel listInfo = new SPOListInformationModel();
                            listInfo.WebUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.WebUrlHeaderName));
                            listInfo.WebTitle = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.WebTitleHeaderName));
                            listInfo.WebId = _reader.GetGuid(_reader.GetOrdinal(CommonAppSettings.WebIDHeaderName));
                            listInfo.ListId = _reader.GetGuid(_reader.GetOrdinal(CommonAppSettings.ListIDHeaderName));
                            listInfo.ListTitle = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.ListTitleHeaderName));
                            listInfo.ListUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.ListUrlHeaderName));
                            listInfo.SourceWebUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.SourceWebUrlHeaderName));
                            listInfo.SourceListUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.SourceListUrlHeaderName));

                            spolistInformations.Add(listInfo);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonAppSettings.HistoryViewLogName, CommonAppSettings.UnHandledExceptionInHistoryViewLog, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonAppSettings.HistoryViewLogName, CommonAppSettings.UnHandledExceptionInListIDQueryLog, ex.Message);
            }

            return spolistInformations;
        }

        /// <summary>
        /// Same query and mapping as the overload above, but for a `SubSiteInfo`; only its `WebId`
        /// is used.
        /// </summary>
        private async Task<List<SPOListInformationModel>> GetListIDforSelectedSite(SubSiteInfo siteInfo)
        {
            List<SPOListInformationModel> spolistInformations = new List<SPOListInformationModel>();
            try
            {
                SQLiteCommand _command = new SQLiteCommand(string.Format(CommonAppSettings.SPORepListIDDetailsQueryFormat, siteInfo.WebId), _connection);
                using (DbDataReader _reader = await _command.ExecuteReaderAsync())
                {
                    while (await _reader.ReadAsync())
                    {
                        try
                        {
                            SPOListInformationModel listInfo = new SPOListInformationModel();
                            listInfo.WebUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.WebUrlHeaderName));
                            listInfo.WebTitle = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.WebTitleHeaderName));
                            listInfo.WebId = _reader.GetGuid(_reader.GetOrdinal(CommonAppSettings.WebIDHeaderName));
                            listInfo.ListId = _reader.GetGuid(_reader.GetOrdinal(CommonAppSettings.ListIDHeaderName));
                            listInfo.ListTitle = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.ListTitleHeaderName));
                            listInfo.ListUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.ListUrlHeaderName));
                            listInfo.SourceWebUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.SourceWebUrlHeaderName));
                            listInfo.SourceListUrl = _reader.GetString(_reader.GetOrdinal(CommonAppSettings.SourceListUrlHeaderName));

                            spolistInformations.Add(listInfo);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonAppSettings.HistoryViewLogName, CommonAppSettings.UnHandledExceptionInHistoryViewLog, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonAppSettings.HistoryViewLogName, CommonAppSettings.UnHandledExceptionInListIDQueryLog, ex.Message);
            }

            return spolistInformations;
        }

        /// <summary>
        /// The three steps are awaited one after another, so each starts only after the previous
        /// one finishes. The rows from the XML step are therefore in the collections before
        /// `BindListHistoryValuesAsync` runs.
        /// </summary>
        public async Task BindHistoryValuesFromSPOSiteAsync(SPOListInformationModel siteIfoItem, bool isSelectedSite)
        {
            await Task.Run(async () =>
            {
                // The isSelectedSite argument is passed on, so rows go to UserHistoryItems only
                // for the selected site and unless the view category is ItemsAndSite.
                await GetUserHistoryDetailsFromXMLAsync(siteIfoItem, isSelectedSite);
                await BindListHistoryValuesAsync(siteIfoItem);
                await BindReplicationAuditValues(siteIfoItem);
            });
        }

    }
}
