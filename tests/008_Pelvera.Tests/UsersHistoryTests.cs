using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // A run's history, written to its history database in the run's time-stamped folder,
    // is read back by the users history screen's view model.
    public class UsersHistoryTests : UserDataFolderTest
    {
        private static readonly string Root = Guid.NewGuid().ToString(), Sub = Guid.NewGuid().ToString();

        private string Run(params string[] inserts)
        {
            string folder = Path.Combine(Product.HistoriesFolderPath, "Alpha", Product.TimeStamp);
            Directory.CreateDirectory(folder);
            using (var connection = new SQLiteConnection("Data Source=" + Path.Combine(folder, "DockitActivity.sqlite")))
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

        // The run double-clicked in the project history list opens by the settings the run kept
        // where a run writes them: another job's run gives the users history read from that run's
        // folder; a migration job's run opens the run's detail, its users unread.
        private async Task<UsersHistoryViewModel> OpenFromHistoryList(JobType jobType)
        {
            var settings = new ProjectSettings { Name = "Alpha", MigrationJobType = jobType };
            Product.Project = settings;
            try
            {
                Run(SubSite);
                await settings.SaveAsync();
                await settings.CopyToAsync(Product.TimestampSettingsFolder);
                Directory.CreateDirectory(Path.Combine(Product.HistoriesFolderPath, "Alpha", "20000101_000000"));
                return await ProjectHistoriesViewModel.ReadHistoryJob(ProjectHistoryRun.Read("Alpha").Last().FolderPath);
            }
            finally
            {
                Product.Project = null;
            }
        }

        [Fact]
        public async Task TheRunChosenInTheHistoryListOpensThatRunsUsersHistory()
        {
            var history = await OpenFromHistoryList(JobType.SPOToSPO);

            Assert.Equal(Path.Combine(Product.HistoriesFolderPath, "Alpha", Product.TimeStamp), history.TimeStampLogFolderPath);
            Assert.Equal(JobType.SPOToSPO, history._jobSettings.MigrationJobType);
            Assert.Equal("Team", Assert.Single(history._subSitesInfos).WebTitle);
        }

        [Fact]
        public async Task AMigrationJobsRunOpensTheRunsDetail()
        {
            var history = await OpenFromHistoryList(JobType.Migration);

            Assert.True(ProjectHistoriesViewModel.OpensRunDetail(history._jobSettings));
            Assert.Empty(history._subSitesInfos);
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

                File.Move(Path.Combine(folder, "DockitActivity.sqlite"), Path.Combine(folder, "DockitActivity_State.sqlite"));
                var state = new UsersHistoryViewModel(null, folder);
                await state.Initialize();
                Assert.Empty(state._subSitesInfos);
            }
            finally
            {
                LogService.CloseLogWriter();
            }
        }

        // The audit entries of a site are those of its web only; those of a list, read from the
        // database the run left in its folder, are the list's own.
        [Fact]
        public async Task AuditEntriesAreThoseOfTheSiteOrListShown()
        {
            string list = Guid.NewGuid().ToString();
            string folder = Run("INSERT INTO AuditLog VALUES (@Sub, NULL, 'https://s.example/a', 'https://t.example/sites/a/Team', 'Feature activation', 'Publishing', 'Done', '', 'Site')",
                "INSERT INTO AuditLog VALUES (@Sub, '" + list + "', 'https://s.example/a/Docs', 'https://t.example/sites/a/Team/Docs', 'Column creation', 'Owner', 'Done', '', 'List')",
                "INSERT INTO AuditLog VALUES (@Root, NULL, 'https://s.example', 'https://t.example/sites/a', 'Column creation', 'Title', 'Done', '', 'Site')");
            using (var connection = new SQLiteConnection("Data Source=" + Path.Combine(folder, "DockitActivity.sqlite")))
            {
                connection.Open();
                var site = new SiteOrListAuditLogViewModel(folder, connection);
                await site.GetUserLogDetailsFromSQLite(new Guid(Sub));
                Assert.Equal(new[] { "Publishing", "Owner" }, site.AuditLogItems.Select(e => e.Object));
                Assert.Equal(Guid.Empty, site.AuditLogItems[0].ListID);
            }

            var ofList = new SiteOrListAuditLogViewModel();
            ofList.LoadObjects(new Pelvera.DocKIT.UX.Model.SPOListInformationModel { WebId = new Guid(Sub), ListId = new Guid(list) }, folder);
            await ofList.LoadAsync();
            var entry = Assert.Single(ofList.AuditLogItems);
            Assert.Equal(new[] { "Column creation", "https://t.example/sites/a/Team/Docs" }, new[] { entry.Action, entry.TargetUrl });
        }
    }
}
