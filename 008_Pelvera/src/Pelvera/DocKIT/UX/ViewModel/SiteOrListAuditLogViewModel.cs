using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The audit entries of one site or list of a run: what the run created or changed there, as
    /// the AuditLog table of the run's history database records it.
    /// </summary>
    public class SiteOrListAuditLogViewModel : ViewModelBase
    {
        // The entries of a web, or of one list of it when a list id is given.
        private const string QueryAuditLog = "SELECT * FROM AuditLog WHERE WebId = @WebId AND (@ListId = '' OR ListId = @ListId)";

        private readonly string _jobHistoryTimeStampFolderPath;
        private readonly SQLiteConnection _connection;
        private SPOListInformationModel _item;
        private string _historyPath;
        private string _header;
        private string _headerTitle;

        public SiteOrListAuditLogViewModel()
        {
        }

        public SiteOrListAuditLogViewModel(string jobHistoryTimeStampFolderPath, SQLiteConnection connection)
        {
            _jobHistoryTimeStampFolderPath = jobHistoryTimeStampFolderPath;
            _connection = connection;
        }

        public ObservableCollection<SiteOrListAuditLogModel> AuditLogItems { get; } = new ObservableCollection<SiteOrListAuditLogModel>();

        /// <summary>The site's title, above the entries.</summary>
        public string Header
        {
            get { return _header; }
            set { _header = value; OnPropertyChanged(); }
        }

        /// <summary>The kind of entries shown, such as the site's features.</summary>
        public string HeaderTitle
        {
            get { return _headerTitle; }
            set { _headerTitle = value; OnPropertyChanged(); }
        }

        /// <summary>Shows the given entries in place of the ones shown.</summary>
        public void LoadByEntities(IEnumerable<SiteOrListAuditLogModel> entries)
        {
            AuditLogItems.Clear();
            foreach (var entry in entries)
            {
                AuditLogItems.Add(entry);
            }
        }

        /// <summary>The site or list whose entries Load reads, and the run's history folder that holds its database.</summary>
        public void LoadObjects(SPOListInformationModel item, string historyPath)
        {
            _item = item;
            _historyPath = historyPath;
        }

        public async void Load()
        {
            await LoadAsync();
        }

        /// <summary>
        /// Reads the entries of the site or list given to LoadObjects from the history database in
        /// the run's folder; none when the folder holds no database.
        /// </summary>
        public async Task LoadAsync()
        {
            try
            {
                string dataBase = FindRunDataBase(_historyPath);
                if (dataBase == null || _item == null)
                {
                    LoadByEntities(new List<SiteOrListAuditLogModel>());
                    return;
                }
                using (var connection = new SQLiteConnection(string.Format(CoreConstants.LIVE_SQLITE_CONNECTION_STRING, dataBase)))
                {
                    await connection.OpenAsync();
                    LoadByEntities(await ReadAsync(connection, _item.WebId, _item.ListId));
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.UsersHistory, "LoadAsync", ex.Message);
            }
        }

        /// <summary>Reads the audit entries of one site of the run; with no database open there are none.</summary>
        public async Task GetUserLogDetailsFromSQLite(Guid webId)
        {
            LoadByEntities(_connection == null ? new List<SiteOrListAuditLogModel>() : await ReadAsync(_connection, webId, Guid.Empty));
        }

        /// <summary>
        /// The run's database in its time-stamped folder, as the users history finds it: the first
        /// database or backup file that is no resume state; null when there is none.
        /// </summary>
        internal static string FindRunDataBase(string folder)
        {
            return Directory.Exists(folder) ? Directory.EnumerateFiles(folder).FirstOrDefault(f =>
                !Path.GetFileName(f).Contains(CoreConstants.StateFileSuffix) &&
                (string.Equals(Path.GetExtension(f), CoreConstants.SQLITE_DATA_BASE_EXTENSION_WITH_DOT, StringComparison.InvariantCultureIgnoreCase) ||
                 string.Equals(Path.GetExtension(f), CoreConstants.BACKUP_EXTENSION, StringComparison.InvariantCultureIgnoreCase))) : null;
        }

        /// <summary>A row that cannot be read is logged and left out.</summary>
        private static async Task<List<SiteOrListAuditLogModel>> ReadAsync(SQLiteConnection connection, Guid webId, Guid listId)
        {
            var entries = new List<SiteOrListAuditLogModel>();
            using (var command = new SQLiteCommand(QueryAuditLog, connection))
            {
                command.Parameters.AddWithValue("@WebId", webId.ToString());
                command.Parameters.AddWithValue("@ListId", listId == Guid.Empty ? string.Empty : listId.ToString());
                using (DbDataReader reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        try
                        {
                            string rowListId = reader["ListId"] as string;
                            entries.Add(new SiteOrListAuditLogModel
                            {
                                WebID = webId,
                                ListID = string.IsNullOrEmpty(rowListId) ? Guid.Empty : new Guid(rowListId),
                                SourceUrl = reader["SourceUrl"] as string,
                                TargetUrl = reader["TargetUrl"] as string,
                                Action = reader["Action"] as string,
                                Object = reader["Object"] as string,
                                Status = reader["Status"] as string,
                                Remarks = reader["Remarks"] as string,
                                Category = reader["Category"] as string
                            });
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.UsersHistory, "GetUserLogDetailsFromSQLite", ex.Message);
                        }
                    }
                }
            }
            return entries;
        }
    }
}
