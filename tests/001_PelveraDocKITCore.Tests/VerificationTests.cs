using System;
using System.Data.SQLite;
using System.IO;
using System.Net;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using SharePointStandIn;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class VerificationTests
    {
        private readonly CoreFolders folders;

        public VerificationTests(CoreFolders folders)
        {
            this.folders = folders;
        }

        /// <summary>
        /// J001-8: the migration's records are checked against the site; a missing file and a
        /// missing folder go to the list file, the items below a missing folder do not.
        /// </summary>
        [Fact]
        public async Task RecordsMissingFromTheSiteAreListed()
        {
            string folder = Path.Combine(folders.Root, "verify");
            using (var server = StandInServer.StartOnFreePort(Path.Combine(folder, "farm")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/t\",\"Lists\":[{\"Title\":\"Documents\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/t/Docs\","
                    + "\"Items\":[{\"Values\":{\"FileLeafRef\":\"readme.txt\"}},{\"Values\":{\"FSObjType\":1,\"FileLeafRef\":\"Reports\"}}]}]}}]}");
                string store = Path.Combine(folder, "Migration.log");
                using (var connection = new SQLiteConnection("Data Source=" + store))
                {
                    connection.Open();
                    new SQLiteCommand("CREATE TABLE Records (SourceIndex INTEGER, PackageIndex INTEGER, Source TEXT, WebUrl TEXT, WebServerRelativeUrl TEXT, ListId GUID, TargetFolderUrl TEXT, TargetItemUrl TEXT, TargetItemId GUID, ItemType TEXT, State TEXT)", connection).ExecuteNonQuery();
                    foreach (var row in new[] { "readme.txt,File", "Reports,Folder", "missing.txt,File", "Gone,Folder", "Gone/inner.txt,File" })
                    {
                        var insert = new SQLiteCommand("INSERT INTO Records VALUES (0, 1, @source, @web, '/sites/t', @id, @folder, @item, @id, @type, 'Done')", connection);
                        string path = row.Split(',')[0];
                        insert.Parameters.AddWithValue("@source", "/share/" + path);
                        insert.Parameters.AddWithValue("@web", server.BaseUrl + "/sites/t");
                        insert.Parameters.AddWithValue("@id", Guid.NewGuid());
                        insert.Parameters.AddWithValue("@folder", ("/sites/t/Docs/" + (row.EndsWith("Folder") ? path : Path.GetDirectoryName(path))).TrimEnd('/'));
                        insert.Parameters.AddWithValue("@item", "/sites/t/Docs/" + path);
                        insert.Parameters.AddWithValue("@type", row.Split(',')[1]);
                        insert.ExecuteNonQuery();
                    }
                }

                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                cookies.Add(new Uri(server.BaseUrl), new Cookie("SPWebUrl", server.BaseUrl + "/"));
                using (var context = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                using (var verifier = new FileSystemSourcePostMigrationVerifier(context, new ProjectSettings { Name = "Verified" }, store))
                {
                    Assert.True(await verifier.MountAsync());
                    await verifier.CommenceAsync();
                }

                var listed = File.ReadAllLines(Directory.GetFiles(folder, "azure-Migration.log-*.list")[0]);
                Assert.Equal(new[] { "Source,Target", "\"/share/Gone\"," + server.BaseUrl + "/sites/t/Docs/Gone", "\"/share/missing.txt\"," + server.BaseUrl + "/sites/t/Docs" }, listed);
            }
        }
    }
}
