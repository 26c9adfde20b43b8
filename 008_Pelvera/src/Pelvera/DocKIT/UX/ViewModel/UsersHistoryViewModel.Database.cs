/*
 * Reads one migration job's history from a SQLite file in a timestamp folder into in-memory lists
 * for the user history view. ResetDb finds the database file and opens the shared _connection. The
 * loaders then read through that connection and rebuild their lists, so ResetDb has to run first.
 * Initialize runs ResetDb and then only the sub-site loader. LoadProjectHistoryUsersInfo runs the
 * full loader chain, with sub-sites last, and then marks progress complete. Errors are logged and
 * not rethrown, at both row and method level, so one bad row is skipped and a failed load leaves
 * its list partial or empty.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Linq;
using System.Runtime.CompilerServices;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.Utilities;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using Pelvera.DocKIT.Core.Azure;
using System.Threading.Tasks;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class UsersHistoryViewModel : ViewModelBase
    {

        /// <summary>
        /// LoadDbEntities depends on the connection that ResetDb assigns. If ResetDb finds no file,
        /// _connection keeps its earlier value, possibly null, and the sub-site query failure is
        /// logged.
        /// </summary>
        public async Task Initialize()
        {
            await ResetDb();
            await LoadDbEntities();
        }


        /// <summary>
        /// The loaders run one after another. An exception from any of them skips the remaining
        /// loaders, and PercentageCompleted and the activity-log visibility are then left
        /// unchanged.
        /// </summary>
        public async Task LoadProjectHistoryUsersInfo()
        {
            try
            {
                LoadingMsg = string.Empty;
                await LoadAllListInfos();
                await LoadListMigrationStatistics();
                await LoadUserProfiles();
                await LoadProfileProperties();
                await LoadProfileMappings();
                await LoadProfileSummary();
                await LoadTopLevelItems();
                await LoadDbEntities();
                // This is reached only after every loader has returned, so 100 means the whole
                // chain ran.
                PercentageCompleted = 100;
                ActivityLogGenerationVisibility = Visibility.Collapsed;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadProjectHistoryUsersInfo", ex.Message);
                LoadingMsg = string.Empty;
            }

        }

        /// <summary>
        /// Does nothing if the folder is missing, and logs no warning in that case. A warning is
        /// logged only when the folder exists but holds no matching file.
        /// </summary>
        async Task ResetDb()
        {
            try
            {
                DirectoryInfo timeStampFolder = new DirectoryInfo(_jobHistoryTimeStampFolderPath);
                if (timeStampFolder.Exists)
                {
                    string dbPath = string.Empty;
                    // The first file that matches wins, and EnumerateFiles returns files in
                    // file-system order. If two candidates exist, which one opens is not fixed by
                    // this code.
                    foreach (FileInfo timeStampFolderFile in timeStampFolder.EnumerateFiles())
                    {
                        // State files are skipped even when their extension matches. Contains is
                        // case-sensitive here, unlike the extension check below.
                        if (!timeStampFolderFile.Name.Contains(CoreConstants.StateFileSuffix))
                        {
                            // The comparison ignores case, so an extension that differs from the
                            // constant only in letter case still matches.
                            if (string.Equals(timeStampFolderFile.Extension, CoreConstants.SQLITE_DATA_BASE_EXTENSION_WITH_DOT, StringComparison.InvariantCultureIgnoreCase) ||
                                 string.Equals(timeStampFolderFile.Extension, CoreConstants.BACKUP_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
                            {
                                dbPath = timeStampFolderFile.FullName;
                                break;
                            }
                        }
                    }
                    if (!string.IsNullOrWhiteSpace(dbPath))
                    {
                        // string.Format inserts the found path into the connection-string
                        // template. The connection stays open in the field for all later loaders.
                        _connection = new SQLiteConnection(string.Format(CoreConstants.LIVE_SQLITE_CONNECTION_STRING, dbPath));
                        await _connection.OpenAsync();
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteWarning(Guid.NewGuid(), StaticConstants.UsersHistoryViewModelClassName, "LoadProjectHistoryUsersInfo", "Logs are not present in this time stamp.");
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadProjectHistoryUsersInfo", ex.Message);
            }
        }

        /// <summary>
        /// The list is replaced at each call, so reloading does not accumulate duplicate sub-sites.
        /// </summary>
        async Task LoadDbEntities()
        {
            try
            {
                LoadingMsg = ClientResources.ConnectingToDB;

                _subSitesInfos = new List<SubSiteInfo>();

                SQLiteCommand subSitesCommand = new SQLiteCommand(string.Format(CoreConstants.LIVE_QUERY_TO_SELECT_USER_PROFILES__SUB_SITES), _connection);
                using (DbDataReader subSiteReader = await subSitesCommand.ExecuteReaderAsync())
                {
                    while (await subSiteReader.ReadAsync())
                    {
                        // GetString throws when a column holds NULL or a non-text value. This
                        // inner catch logs that row and skips it, and reading continues with the
                        // next row.
                        try
                        {
                            SubSiteInfo info = new SubSiteInfo();
                            info.WebId = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.SOURCE_WEB_ID));
                            info.WebTitle = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.WEB_TITLE));
                            info.WebUrl = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.SOURCE_WEB_URL));
                            info.ParentSiteTitle = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.PARENT_WEB_TITLE));
                            info.ParentSiteUrl = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.PARENT_WEB_URL));
                            info.Status = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.USER_PROFILES_SOURCE_WEB_ITEM_TYPE));
                            info.Remarks = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.ITEM_IDENTIFICATION));
                            info.ParentWebId = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.PARENT_WEB_ID));
                            info.TargetWebUrl = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.USER_PROFILES_TARGET_WEB_URL));
                            info.TargetWebId = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.PROFILES_TARGET_WEB_ID));
                            // Title and Url are filled from the parent web columns, and
                            // SourceWebUrl repeats the source web URL already stored in WebUrl.
                            info.Title = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.PARENT_WEB_TITLE));
                            info.Url = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.PARENT_WEB_URL));
                            info.SourceWebUrl = subSiteReader.GetString(subSiteReader.GetOrdinal(CoreConstants.SOURCE_WEB_URL));
                            _subSitesInfos.Add(info);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadDbEntities", ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadDbEntities", ex.Message);
            }
            // The message is cleared whether or not the read succeeded.
            LoadingMsg = string.Empty;
        }

        /// <summary>
        /// Without an open connection the list stays empty and nothing is logged. With a
        /// connection, each row becomes one SPOListInformationModel unless a required column fails.
        /// </summary>
        async Task LoadAllListInfos()
        {
            try
            {
                LoadingMsg = ClientResources.LoadingLibrariesLists;
                _allListInfos = new List<SPOListInformationModel>();
                try
                {
                    if (_connection != null)
                    {
                        SQLiteCommand listsCommand = new SQLiteCommand(string.Format(CoreConstants.LIVE_QUERY_TO_SELECT_ALL_LISTS), _connection);
                        using (DbDataReader listReader = await listsCommand.ExecuteReaderAsync())
                        {
                            while (await listReader.ReadAsync())
                            {
                                try
                                {
                                    SPOListInformationModel info = new SPOListInformationModel();
                                    info.WebUrl = listReader.GetString(listReader.GetOrdinal(CoreConstants.SOURCE_WEB_URL));
                                    info.WebTitle = listReader.GetString(listReader.GetOrdinal(CoreConstants.WEB_TITLE));
                                    // GetGuid throws if the stored value cannot be read as a Guid,
                                    // and the row is then skipped by the catch below.
                                    info.WebId = listReader.GetGuid(listReader.GetOrdinal(CoreConstants.SOURCE_WEB_ID));
                                    info.ListId = listReader.GetGuid(listReader.GetOrdinal(CoreConstants.LIST_ID));
                                    info.ListTitle = listReader.GetString(listReader.GetOrdinal(CoreConstants.LIST_TITLE));
                                    info.ListUrl = listReader.GetString(listReader.GetOrdinal(CoreConstants.LIST_URL));
                                    info.SourceWebUrl = listReader.GetString(listReader.GetOrdinal(CoreConstants.SOURCE_SITE_URL));
                                    info.SourceListUrl = listReader.GetString(listReader.GetOrdinal(CoreConstants.SOURCE_LIST_URL));
                                    info.Status = listReader.GetString(listReader.GetOrdinal(CoreConstants.USER_PROFILES_SOURCE_WEB_ITEM_TYPE));
                                    info.Remarks = listReader.GetString(listReader.GetOrdinal(CoreConstants.ITEM_IDENTIFICATION));
                                    info.SourceConcatenatedUrl = new Uri(new Uri(info.SourceWebUrl), info.SourceListUrl).OriginalString;
                                    info.TargetUrl = new Uri(new Uri(info.WebUrl), info.ListUrl).OriginalString;
                                    // These three columns are optional. The first failure leaves
                                    // it and the fields after it at their defaults, yet the row is
                                    // still added.
                                    try
                                    {
                                        info.SourceListID = listReader.GetString(listReader.GetOrdinal(CoreConstants.SOURCE_LIST_ID));
                                        info.SourceListBaseType = listReader.GetString(listReader.GetOrdinal(CoreConstants.SOURCE_LIST_BASE_TYPE));
                                        info.BaseTemplate = listReader.GetString(listReader.GetOrdinal(CoreConstants.BASE_TEMPLATE));
                                    }
                                    catch (Exception)
                                    {
                                    }
                                    _allListInfos.Add(info);
                                }
                                catch (Exception ex)
                                {
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadAllListInfos", ex.Message);
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Catches failures of the command or reader itself, such as a missing table.
                    // Rows already read stay in the list.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadAllListInfos", ex.Message);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StaticConstants.UsersHistoryViewModelClassName, "LoadAllListInfos", ex.Message);
            }
            // The message is cleared even after a failure, so the view stops showing the loading
            // text.
            LoadingMsg = string.Empty;
        }
    }
}
