using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.Common;
using System.Data.SQLite;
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
        private const string QueryAuditLogOfWeb = "SELECT * FROM AuditLog WHERE WebId = @WebId";

        private readonly string _jobHistoryTimeStampFolderPath;
        private readonly SQLiteConnection _connection;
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

        /// <summary>
        /// Reads the audit entries of one site of the run. A row that cannot be read is logged and
        /// left out; with no database open there are none.
        /// </summary>
        public async Task GetUserLogDetailsFromSQLite(Guid webId)
        {
            var entries = new List<SiteOrListAuditLogModel>();
            if (_connection != null)
            {
                using (var command = new SQLiteCommand(QueryAuditLogOfWeb, _connection))
                {
                    command.Parameters.AddWithValue("@WebId", webId.ToString());
                    using (DbDataReader reader = await command.ExecuteReaderAsync())
                    {
                        while (await reader.ReadAsync())
                        {
                            try
                            {
                                string listId = reader["ListId"] as string;
                                entries.Add(new SiteOrListAuditLogModel
                                {
                                    WebID = webId,
                                    ListID = string.IsNullOrEmpty(listId) ? Guid.Empty : new Guid(listId),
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
            }
            LoadByEntities(entries);
        }
    }
}
