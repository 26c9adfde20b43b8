using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using SharePointStandIn;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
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
        /// A run's own records, read from the run's folder as the history screen reads them,
        /// are checked against the site: a file and a folder removed from the site since the run
        /// go to the list file, as does a missing file whose name begins with the folder's; the
        /// items below the missing folder do not. The run's end
        /// makes its activity report.
        /// </summary>
        [Fact]
        public async Task ARunsRecordsMissingFromTheSiteAreListed()
        {
            string folder = Path.Combine(folders.Root, "verify");
            using (var server = StandInServer.StartOnFreePort(Path.Combine(folder, "farm")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/t\",\"Lists\":[{\"Title\":\"Documents\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/t/Docs\"}]}}]}");
                var project = new ProjectSettings { Name = "Verified" };
                project.AzureStorage.StorageName = Environment.GetEnvironmentVariable("AZURE_STORAGE_CONNECTION_STRING") ?? "UseDevelopmentStorage=true";
                await project.SaveAsync();
                string share = Path.Combine(folder, "share");
                Directory.CreateDirectory(Path.Combine(share, "Reports"));
                File.WriteAllText(Path.Combine(share, "readme.txt"), "hello");
                File.WriteAllText(Path.Combine(share, "Reports", "q1.csv"), "a,b");
                File.WriteAllText(Path.Combine(share, "Reports.txt"), "notes");
                File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", share + "," + server.BaseUrl + "/sites/t/Docs" });

                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                using (var context = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                {
                    using (var client = new CMPackageCloudStorageClient(context, project) { ProgressReporter = new Progress<CMPackageCloudUploadProgressReport>() })
                    {
                        await client.LoadEntitiesAsync();
                        await client.ExecuteAsync();
                        Assert.Equal(ExecutionResult.Completed, await client.CompleteExecutionAsync());
                    }

                    Assert.Equal(4, File.ReadAllLines(Path.Combine(project.TimestampLogsFolder, "DockitActivity.csv")).Length);
                    using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                    {
                        ctx.Web.GetFileByServerRelativeUrl("/sites/t/Docs/share/readme.txt").DeleteObject();
                        ctx.Web.GetFileByServerRelativeUrl("/sites/t/Docs/share/Reports.txt").DeleteObject();
                        ctx.Web.GetFolderByServerRelativeUrl("/sites/t/Docs/share/Reports").DeleteObject();
                        ctx.ExecuteQuery();
                    }

                    string store = Directory.GetFiles(project.TimestampFolder, "*.log").FirstOrDefault();
                    using (var verifier = new FileSystemSourcePostMigrationVerifier(context, project, store))
                    {
                        Assert.True(await verifier.MountAsync());
                        await verifier.CommenceAsync();
                    }
                }

                var listed = File.ReadAllLines(Directory.GetFiles(project.TimestampFolder, "*.list")[0]);
                Assert.Equal(new[] { "Source,Target", "\"" + Path.Combine(share, "Reports") + "\"," + server.BaseUrl + "/sites/t/Docs/share/Reports", "\"" + Path.Combine(share, "Reports.txt") + "\"," + server.BaseUrl + "/sites/t/Docs/share", "\"" + Path.Combine(share, "readme.txt") + "\"," + server.BaseUrl + "/sites/t/Docs/share" }, listed);
            }
        }
    }
}
