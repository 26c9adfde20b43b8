using System.Collections.Generic;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Utilities;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class RegistryTests
    {
        private readonly CoreFolders folders;

        public RegistryTests(CoreFolders folders)
        {
            this.folders = folders;
        }

        public class PathRow : ISQLiteEntityReadable
        {
            public string Path;

            public void ReadEntity(DbDataReader reader)
            {
                Path = reader.GetStringOrEmpty(0);
            }
        }

        [Fact]
        public async Task QueuedWritesAreReadAfterCommit()
        {
            Directory.CreateDirectory(folders.Root);
            var registry = new SQLiteRegistryService(Path.Combine(folders.Root, "Verification.db"), CancellationToken.None);
            Assert.True(await registry.CreateOrOpenRegistryStoreAsync());

            await registry.ExecuteNonQueryAsync(new SQLiteCommand("CREATE TABLE Items (Path TEXT)"));
            for (int index = 0; index < 3; index++)
            {
                var insert = new SQLiteCommand("INSERT INTO Items (Path) VALUES (@path)");
                insert.Parameters.AddWithValue("@path", "/docs/" + index);
                await registry.ExecuteNonQueryAsync(insert);
            }
            await registry.CommitAsync(null);

            Assert.True(await registry.CheckIfTableExistsAsync("Items"));
            Assert.False(await registry.CheckIfTableExistsAsync("Missing"));
            var paths = new List<string>();
            Assert.Equal(3, await registry.ExecuteReaderAsync<PathRow>(new SQLiteCommand("SELECT Path FROM Items ORDER BY Path"), row => paths.Add(row.Path)));
            Assert.Equal(new[] { "/docs/0", "/docs/1", "/docs/2" }, paths);
            await registry.CloseAsync();
        }

        // A caller that waits on its write while another caller's commit is already saving the batch that holds it
        // is released only once that batch is saved.
        [Fact]
        public async Task AWriteWaitedOnWhileItsBatchIsSavingIsWaitedOnUntilSaved()
        {
            Directory.CreateDirectory(folders.Root);
            string store = Path.Combine(folders.Root, "Saving.db");
            var registry = new SQLiteRegistryService(store, CancellationToken.None);
            Assert.True(await registry.CreateOrOpenRegistryStoreAsync());
            await registry.ExecuteNonQueryAsync(new SQLiteCommand("CREATE TABLE Items (Path TEXT)"));
            await registry.CommitAsync(null);

            Task other, mine;
            var first = new SQLiteCommand("INSERT INTO Items (Path) VALUES ('/docs/0')");
            var second = new SQLiteCommand("INSERT INTO Items (Path) VALUES ('/docs/1')");
            using (var holder = new SQLiteConnection("Data Source=" + store))
            {
                holder.Open();
                using (holder.BeginTransaction())
                {
                    using (var write = new SQLiteCommand("INSERT INTO Items (Path) VALUES ('held')", holder)) write.ExecuteNonQuery();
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

            var paths = new List<string>();
            await registry.ExecuteReaderAsync<PathRow>(new SQLiteCommand("SELECT Path FROM Items ORDER BY Path"), row => paths.Add(row.Path));
            Assert.Equal(new[] { "/docs/0", "/docs/1" }, paths);
            await registry.CloseAsync();
        }
    }
}
