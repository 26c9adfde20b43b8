using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // J008-13: a run's history, written to its history database in the run's time-stamped folder,
    // is read back by the users history screen's view model.
    public class UsersHistoryTests : UserDataFolderTest
    {
        private static readonly string Root = Guid.NewGuid().ToString(), Sub = Guid.NewGuid().ToString();

        private string Run(params string[] inserts)
        {
            string folder = Path.Combine(_data, "History", "Alpha", "20300101_070000");
            Directory.CreateDirectory(folder);
            using (var connection = new SQLiteConnection("Data Source=" + Path.Combine(folder, "History.sqlite")))
            {
                connection.Open();
                new SQLiteCommand(Product.JobHistoryDataBaseSchema, connection).ExecuteNonQuery();
                foreach (string insert in inserts)
                {
                    var command = new SQLiteCommand(insert, connection);
                    command.Parameters.AddWithValue("@Root", Root);
                    command.Parameters.AddWithValue("@Sub", Sub);
                    command.ExecuteNonQuery();
                }
            }
            return folder;
        }

        private const string SubSite = "INSERT INTO Webs VALUES (@Sub, 'Team', 'https://t.example/sites/a/Team', @Root, 'A', 'https://t.example/sites/a', @Sub, 'https://t.example/sites/a/Team', 'Stopped', 'timeout')";

        [Fact]
        public async Task SubSitesOfARunAreReadBackFromItsHistoryDatabase()
        {
            var history = new UsersHistoryViewModel(new Pelvera.DocKIT.Core.Settings.ProjectSettings { Name = "Alpha" }, Run(SubSite));

            await history.Initialize();

            var site = Assert.Single(history._subSitesInfos);
            Assert.Equal(new[] { Sub, "Team", "https://t.example/sites/a/Team", Root, "Stopped", "timeout" },
                new[] { site.WebId, site.WebTitle, site.WebUrl, site.ParentWebId, site.Status, site.Remarks });
            Assert.Equal("A", site.ParentSiteTitle);
            Assert.Equal(Sub, site.TargetWebId);
        }

        // A row the reader cannot map (a column left NULL) is logged and dropped, the others load;
        // a folder whose only database is a run's state file has no history.
        [Fact]
        public async Task UnreadableRowsAndStateFilesGiveNoHistory()
        {
            LogService.CloseLogWriter();
            Product.InitializeLoggingService();
            try
            {
                string folder = Run(SubSite, "INSERT INTO Webs (WebId, WebTitle) VALUES ('x', 'broken')");
                var history = new UsersHistoryViewModel(null, folder);
                await history.Initialize();
                Assert.Equal("Team", Assert.Single(history._subSitesInfos).WebTitle);

                File.Move(Path.Combine(folder, "History.sqlite"), Path.Combine(folder, "History_State.sqlite"));
                var state = new UsersHistoryViewModel(null, folder);
                await state.Initialize();
                Assert.Empty(state._subSitesInfos);
            }
            finally
            {
                LogService.CloseLogWriter();
            }
        }

        // The audit entries of a site are those of its web only.
        [Fact]
        public async Task AuditEntriesOfASiteAreReadByItsWebId()
        {
            string folder = Run("INSERT INTO AuditLog VALUES (@Sub, NULL, 'https://s.example/a', 'https://t.example/sites/a/Team', 'Site feature', 'Publishing', 'Done', '', 'Site')",
                "INSERT INTO AuditLog VALUES (@Root, NULL, 'https://s.example', 'https://t.example/sites/a', 'Column creation', 'Title', 'Done', '', 'Site')");
            using (var connection = new SQLiteConnection("Data Source=" + Path.Combine(folder, "History.sqlite")))
            {
                connection.Open();
                var audit = new SiteOrListAuditLogViewModel(folder, connection);
                await audit.GetUserLogDetailsFromSQLite(new Guid(Sub));
                var entry = Assert.Single(audit.AuditLogItems);
                Assert.Equal(new[] { "Site feature", "Publishing", "https://t.example/sites/a/Team" }, new[] { entry.Action, entry.Object, entry.TargetUrl });
                Assert.Equal(Guid.Empty, entry.ListID);
            }
        }
    }
}
