using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Pelvera.Dockit.Planner.Core.Utilities;
using ISQLiteEntityReadable = Pelvera.DocKIT.Core.Utilities.ISQLiteEntityReadable;
using Xunit;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    public class StoreTests : LogFolderTest
    {
        [Fact]
        public async Task FindingsAndHistoryAreReadBackFromTheStore()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            await handler.WriteInfo("Web", "", "http://source/sites/a", "http://target/sites/a", "Feature", "publishing", "Warning", "missing", "Features");
            await handler.WriteInfo("Web", "Docs", "http://source/sites/a", "http://target/sites/a", "Column", "Region", "Failed", "other type", "Columns");

            List<ValidationReport> all = await handler.GetPreValidationResultsAsync(CancellationToken.None, "");
            Assert.Equal(new[] { "Features", "Columns" }, all.Select(r => r.Category));
            ValidationReport column = Assert.Single(await handler.GetPreValidationResultsAsync(CancellationToken.None, "Columns"));
            Assert.Equal("Docs", column.ListTitle);
            Assert.Equal("Region", column.Object);

            SharePointStatisticsReport report = handler.StatisticsReporter;
            report.TaskName = "Task 1";
            report.SourceSharePoint = "http://source/sites/a";
            report.TargetSharePoint = "http://target/sites/a";
            report.TotalLists = "2";
            await handler.SaveTaskHistoryAsync();

            TaskHistoryReport history = Assert.Single(await handler.GetTaskHistoryResultsAsync(CancellationToken.None));
            Assert.Equal("Task 1", history.TaskName);
            Assert.Equal("http://target/sites/a", history.target);
            Assert.Equal("2", history.TotalLists);
            handler.CloseSQLiteConnection();
        }

        // A write that the store refuses is undone alone: the other writes of its batch are kept, and the caller
        // that waits on it hears of the failure.
        [Fact]
        public async Task AWriteTheStoreRefusesLosesNoOtherWriteOfItsBatchAndIsReportedToItsCaller()
        {
            var registry = new SQLiteRegistryService(Path.Combine(_folder, "store.sqlite"), CancellationToken.None);
            Assert.True(await registry.CreateOrOpenRegistryStoreAsync());
            var create = new SQLiteCommand("create table Runs (Name text not null)");
            await registry.ExecuteNonQueryAsync(create);
            await registry.CommitAsync(create);

            var saved = new SQLiteCommand("insert into Runs (Name) values (@name)");
            saved.Parameters.AddWithValue("@name", "Task 1");
            var refused = new SQLiteCommand("insert into Runs (Name) values (@name)");
            refused.Parameters.AddWithValue("@name", null);
            await registry.ExecuteNonQueryAsync(saved);
            await registry.ExecuteNonQueryAsync(refused);
            await Assert.ThrowsAnyAsync<Exception>(() => registry.CommitAsync(refused));

            var names = new List<string>();
            using (var read = new SQLiteCommand("select Name from Runs"))
                await registry.ExecuteReaderAsync<Run>(read, run => names.Add(run.Name));
            Assert.Equal(new[] { "Task 1" }, names);
            await registry.CloseAsync();
            registry.CloseStore();
        }

        // A caller that waits on its write while another caller's commit is already saving the batch that holds it
        // is released only once that batch is saved.
        [Fact]
        public async Task AWriteWaitedOnWhileItsBatchIsSavingIsWaitedOnUntilSaved()
        {
            string store = Path.Combine(_folder, "store.sqlite");
            var registry = new SQLiteRegistryService(store, CancellationToken.None);
            Assert.True(await registry.CreateOrOpenRegistryStoreAsync());
            var create = new SQLiteCommand("create table Runs (Name text not null)");
            await registry.ExecuteNonQueryAsync(create);
            await registry.CommitAsync(create);

            Task other, mine;
            var first = new SQLiteCommand("insert into Runs (Name) values ('Task 1')");
            var second = new SQLiteCommand("insert into Runs (Name) values ('Task 2')");
            using (var holder = new SQLiteConnection("Data Source=" + store))
            {
                holder.Open();
                using (holder.BeginTransaction())
                {
                    using (var write = new SQLiteCommand("insert into Runs (Name) values ('held')", holder)) write.ExecuteNonQuery();
                    await registry.ExecuteNonQueryAsync(first);
                    await registry.ExecuteNonQueryAsync(second);
                    other = registry.CommitAsync(second);
                    await Task.Delay(300);
                    mine = registry.CommitAsync(first);
                    await Task.Delay(300);
                    Assert.False(mine.IsCompleted);
                }
            }
            await Task.WhenAll(other, mine);

            var names = new List<string>();
            using (var read = new SQLiteCommand("select Name from Runs"))
                await registry.ExecuteReaderAsync<Run>(read, run => names.Add(run.Name));
            Assert.Equal(new[] { "Task 1", "Task 2" }, names);
            await registry.CloseAsync();
            registry.CloseStore();
        }

        private class Run : ISQLiteEntityReadable
        {
            public string Name;
            public void ReadEntity(DbDataReader reader) => Name = reader.GetString(0);
        }
    }
}
