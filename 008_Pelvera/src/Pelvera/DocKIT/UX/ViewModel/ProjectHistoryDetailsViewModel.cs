using System;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>One run of a project: its lists, sites and files as its history folder records them.</summary>
    public class ProjectHistoryDetailsViewModel : ViewModelBase
    {
        private const string QueryListActivity = "SELECT * FROM dockit365activity WHERE Path LIKE @Path ORDER BY id";

        private int _loadingVisibility = (int)Visibility.Collapsed;

        /// <summary>The run's history folder.</summary>
        public string _historyPath;

        public string _jobName;

        /// <summary>The list or library shown, and its title.</summary>
        public UsersHistoryModel CurrentSiteInfo { get; set; }
        public string UserName { get; set; }

        /// <summary>Whether the run's rows are the lists of a library migration.</summary>
        public bool IsLibraryMode { get; set; }

        public JobType JobType { get; set; }

        public JobUserType JobUserType { get; set; }

        /// <summary>The run's error and ignored file counts.</summary>
        public long TotalErrors { get; set; }
        public long TotalFilesIgnored { get; set; }
        public string ErrorsCount { get; set; }

        /// <summary>The run's manifest folder, beside its logs in the history folder.</summary>
        public string MainFestFolderPath
        {
            get { return string.IsNullOrEmpty(_historyPath) ? string.Empty : System.IO.Path.Combine(_historyPath, "Manifest"); }
        }

        /// <summary>The site and list audit rows of the run.</summary>
        public ObservableCollection<SiteOrListAuditLogModel> AuditLogItems { get; set; } = new ObservableCollection<SiteOrListAuditLogModel>();

        /// <summary>The items of the list shown, as the run's activity table records them.</summary>
        public ObservableCollection<ProjectHistoryDetailModel> HistoryItems { get; } = new ObservableCollection<ProjectHistoryDetailModel>();

        /// <summary>
        /// Reads the activity of the list shown from the run's database in its time-stamped
        /// folder: the rows whose path lies under the list's source address.
        /// </summary>
        public async Task LoadSPOItems(string timeStampFolderPath)
        {
            HistoryItems.Clear();
            string dataBase = SiteOrListAuditLogViewModel.FindRunDataBase(timeStampFolderPath);
            if (dataBase == null || CurrentSiteInfo == null)
            {
                return;
            }
            LoadingVisibility = Visibility.Visible;
            try
            {
                using (var connection = new SQLiteConnection(string.Format(CoreConstants.LIVE_SQLITE_CONNECTION_STRING, dataBase)))
                {
                    await connection.OpenAsync();
                    using (var command = new SQLiteCommand(QueryListActivity, connection))
                    {
                        command.Parameters.AddWithValue("@Path", (CurrentSiteInfo.SourceConcatenatedUrl ?? string.Empty) + "%");
                        using (DbDataReader reader = await command.ExecuteReaderAsync())
                        {
                            while (await reader.ReadAsync())
                            {
                                long size = reader["Size"] is DBNull ? 0L : Convert.ToInt64(reader["Size"]);
                                HistoryItems.Add(new ProjectHistoryDetailModel
                                {
                                    ActivityDate = Convert.ToString(reader["ActivityDate"]),
                                    SourceIndex = Convert.ToString(reader["SourceIndex"]),
                                    UniqueId = Convert.ToString(reader["UniqueID"]),
                                    Source = Convert.ToString(reader["Path"]),
                                    FileName = Path.GetFileName(Convert.ToString(reader["Path"])),
                                    Blob = Convert.ToString(reader["Blob"]),
                                    Destination = Convert.ToString(reader["Destination"]),
                                    MD5 = Convert.ToString(reader["MD5"]),
                                    SizeInBytes = size,
                                    Size = FileProperties.GetFileSizeFromBytes(size),
                                    Status = Convert.ToString(reader["Status"]),
                                    Remarks = Convert.ToString(reader["Remarks"]),
                                    ActionResult = Convert.ToString(reader["ActionResult"])
                                });
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ProjectHistoryDetailsViewModel), nameof(LoadSPOItems), ex.Message);
            }
            LoadingVisibility = Visibility.Collapsed;
        }

        /// <summary>Shows the audit rows given to AuditLogItems.</summary>
        public Task BindReplicationAuditValues()
        {
            OnPropertyChanged(nameof(AuditLogItems));
            return Task.CompletedTask;
        }

        /// <summary>Shown while the run's files are read or cleaned up.</summary>
        public Visibility LoadingVisibility
        {
            get { return (Visibility)_loadingVisibility; }
            set { _loadingVisibility = (int)value; OnPropertyChanged(); }
        }
    }
}
