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
    }
}
