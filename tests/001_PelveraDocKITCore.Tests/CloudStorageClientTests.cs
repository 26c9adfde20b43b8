using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Blob;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using CamlQuery = Microsoft.SharePoint.Client.CamlQuery;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
using SharePointStandIn;
using System.Net;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class CloudStorageClientTests
    {
        private static readonly string Connection = Environment.GetEnvironmentVariable("AZURE_STORAGE_CONNECTION_STRING") ?? "UseDevelopmentStorage=true";

        /// <summary>A project whose batch file sends a file share folder of two files to a library.</summary>
        private static async Task<ProjectSettings> CreateShareProjectAsync(string name, string target = "https://tenant.example/sites/t/Shared Documents")
        {
            var project = new ProjectSettings { Name = name };
            project.AzureStorage.UseFreeAzureStorage = false;
            project.AzureStorage.StorageName = Connection;
            project.AzureStorage.AccountKey = "local";
            await project.SaveAsync();

            string share = Path.Combine(Product.HistoriesFolderPath, name + "-source");
            Directory.CreateDirectory(Path.Combine(share, "Reports"));
            File.WriteAllText(Path.Combine(share, "readme.txt"), "hello");
            File.WriteAllText(Path.Combine(share, "Reports", "q1.csv"), "a,b");
            File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", share + "," + target });
            return project;
        }

        /// <summary>A file share folder goes into a package on the storage the project names (the local emulator here).</summary>
        [Fact]
        public async Task AFileShareFolderIsPackagedIntoTheProjectsStorage()
        {
            string connection = Connection;
            var project = await CreateShareProjectAsync("Share");
            project.AzureStorage.UseEncryptedBlobs = false;

            using (var client = new CMPackageCloudStorageClient(null, project) { ProgressReporter = new SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }) })
            {
                await client.LoadEntitiesAsync();
                Assert.Single(client.Entities);

                CMPackageCloudUploadStatisticsReport statistics = null;
                client.StatisticsReporter = new SynchronousProgress<CMPackageCloudUploadStatisticsReport>(r => statistics = r);
                await client.ExecuteAsync();
                Assert.Equal(ExecutionResult.Completed, await client.CompleteExecutionAsync());
                Assert.Equal(2, statistics.TotalFilesUploaded);

                var blobs = CloudStorageAccount.Parse(connection).CreateCloudBlobClient();
                var content = blobs.GetContainerReference(client.StorageInformation.SourceContainerName)
                    .ListBlobs(null, true).OfType<CloudBlockBlob>().Select(b => b.Name).OrderBy(n => n, StringComparer.Ordinal).ToArray();
                // The folder's own name leads the paths (the project creates the top level folder).
                Assert.Equal(new[] { "0/Share-source/Reports/q1.csv", "0/Share-source/readme.txt" }, content);

                string manifest = blobs.GetContainerReference(client.StorageInformation.ManifestContainerName).GetBlockBlobReference("Manifest.xml").DownloadText();
                Assert.Contains("Url=\"https://tenant.example/sites/t/Shared Documents/Share-source/Reports/q1.csv\"", manifest);
                Assert.Contains("FileValue=\"0/Share-source/readme.txt\"", manifest);
            }

            // The run's end makes the activity report from the uploads in its activity log.
            var rows = File.ReadAllLines(Path.Combine(project.TimestampLogsFolder, "DockitActivity.csv"));
            Assert.Equal(3, rows.Length);
            Assert.Contains(rows, r => r.Contains("Shared Documents/Share-source/Reports/q1.csv"));
        }

        /// <summary>
        /// A file share folder goes to a stand-in site's library. The run's licence check
        /// refuses, so the test begins behind it, where the job runner signs in (the sign-in's
        /// cookie) and runs the single target client; the items are then read back from the site.
        /// </summary>
        [Fact]
        public async Task AFileShareFolderIsMigratedIntoTheSitesLibrary()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(Product.HistoriesFolderPath, "farm")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/t\",\"Lists\":[{\"Title\":\"Documents\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/t/Shared Documents\"}]}}]}");
                var project = await CreateShareProjectAsync("Migrated", server.BaseUrl + "/sites/t/Shared Documents");
                // The free storage, as a new project has it: the site provisions the package's containers and key.
                project.AzureStorage.UseFreeAzureStorage = true;
                // The metadata file's Title column goes to the items' Title, as the column mapping says.
                string readme = Path.Combine(Product.HistoriesFolderPath, "Migrated-source", "readme.txt");
                project.MetadataFile.FilePath = Path.Combine(Product.HistoriesFolderPath, "Migrated-metadata.csv");
                // The value is longer than a text column holds: the metadata interpreter keeps its first 255 characters.
                string title = "Read me first" + new string('!', 250);
                File.WriteAllText(project.MetadataFile.FilePath, "File Path,File Name,Title\n\"" + readme + "\",readme.txt," + title + "\n");
                var mapping = new ColumnMappingSettings();
                mapping.FolderMetadataColumns.Add(new ColumnSettings { SharePointColumn = "Title", Source = "csv", SourceColumn = "Title" });
                await mapping.SaveAsync(project.ColumnMappingFile);
                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                using (var context = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                using (var client = new CMPackageCloudStorageClient(context, project) { ProgressReporter = new SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }) })
                {
                    await client.LoadEntitiesAsync();
                    await client.ExecuteAsync();
                    Assert.Equal(ExecutionResult.Completed, await client.CompleteExecutionAsync());
                    Assert.NotEqual(Guid.Empty, client.StorageInformation.JobID);
                }

                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var items = ctx.Web.Lists.GetByTitle("Documents").GetItems(new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"></View>" });
                    ctx.Load(items);
                    ctx.ExecuteQuery();
                    var urls = items.Select(i => (string)i["FileRef"]).OrderBy(u => u, StringComparer.Ordinal).ToArray();
                    Assert.Equal(new[] { "/sites/t/Shared Documents/Migrated-source", "/sites/t/Shared Documents/Migrated-source/Reports", "/sites/t/Shared Documents/Migrated-source/Reports/q1.csv", "/sites/t/Shared Documents/Migrated-source/readme.txt" }, urls);
                    Assert.Equal(title.Substring(0, 255), items.Single(i => ((string)i["FileRef"]).EndsWith("readme.txt"))["Title"]);
                    Assert.Null(items.Single(i => ((string)i["FileRef"]).EndsWith("q1.csv"))["Title"]);
                }
            }
        }

        /// <summary>
        /// A library of an on-premises source site (read through the source's claims
        /// context) goes to a library of the target site; its folder and files are read back there.
        /// </summary>
        [Fact]
        public async Task ASourceSitesLibraryIsMigratedIntoTheTargetSite()
        {
            string farm = Path.Combine(Product.HistoriesFolderPath, "farm-onprem");
            using (var server = StandInServer.StartOnFreePort(farm))
            {
                Assert.Equal(ExecutionResult.Completed, await MigrateSourceSiteAsync(server, farm, "OnPrem"));

                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var items = ctx.Web.Lists.GetByTitle("Documents").GetItems(new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"></View>" });
                    ctx.Load(items);
                    ctx.ExecuteQuery();
                    Assert.Equal(new[] { "/sites/t/Shared Documents/Plans", "/sites/t/Shared Documents/Plans/plan.txt", "/sites/t/Shared Documents/notes.txt" }, items.Select(i => (string)i["FileRef"]).OrderBy(u => u, StringComparer.Ordinal));
                    Assert.Equal(new DateTime(2020, 3, 4, 5, 6, 7, DateTimeKind.Utc), ((DateTime)items.Single(i => (string)i["FileLeafRef"] == "plan.txt")["Modified"]).ToUniversalTime());
                }
            }
        }

        /// <summary>
        /// A target web, as a run's pipeline opens and mounts it by its address, gives its role
        /// definitions (the permission levels a replicated site's permissions are mapped to): a
        /// custom level keeps its name as its title and its description.
        /// </summary>
        [Fact]
        public async Task AMountedTargetWebGivesItsRoleDefinitions()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(Product.HistoriesFolderPath, "farm-roles")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\"},\"RoleDefinitions\":["
                    + "{\"Id\":1073741829,\"Name\":\"Full Control\",\"RoleTypeKind\":5,\"Low\":4294967295,\"High\":4294967295,\"Order\":1},"
                    + "{\"Id\":1073741900,\"Name\":\"Approve\",\"Description\":\"Can approve items\",\"RoleTypeKind\":0,\"Low\":1,\"High\":0,\"Order\":100}]}]}");
                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                using (var context = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                {
                    var web = new SPWebCache(context, new Uri(server.BaseUrl + "/sites/t"));
                    await web.MountAsync();
                    var roles = await web.RoleDefinitions;
                    Assert.Equal(new[] { "Full Control", "Approve" }, roles.Select(r => r.Name));
                    var custom = roles.Single(r => r.Name == "Approve");
                    Assert.Equal("Approve", custom.Title);
                    Assert.Equal("Can approve items", custom.Description);
                }
            }
        }

        /// <summary>The data allowance holds for a source site too: with it used up, no file goes and the job ends at the limit.</summary>
        [Fact]
        public async Task ASourceSitesUploadStopsWhenTheDataAllowanceIsUsedUp()
        {
            string farm = Path.Combine(Product.HistoriesFolderPath, "farm-limited");
            using (var server = StandInServer.StartOnFreePort(farm))
            {
                EvalRestrictor.Open();
                try
                {
                    Assert.Equal(ExecutionResult.EvalLimitReached, await MigrateSourceSiteAsync(server, farm, "OnPremLimited"));
                }
                finally
                {
                    EvalRestrictor.Close();
                }

                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var items = ctx.Web.Lists.GetByTitle("Documents").GetItems(new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"></View>" });
                    ctx.Load(items);
                    ctx.ExecuteQuery();
                    Assert.DoesNotContain(items, i => Convert.ToInt32(i["FSObjType"]) == 0);
                }
            }
        }

        /// <summary>Runs a job that sends a source site's library (a folder and two files) to the target site's library.</summary>
        private static async Task<ExecutionResult> MigrateSourceSiteAsync(StandInServer server, string farm, string name)
        {
            Directory.CreateDirectory(Path.Combine(farm, "files"));
            File.WriteAllText(Path.Combine(farm, "files", "plan"), "plan");
            File.WriteAllText(Path.Combine(farm, "files", "notes"), "notes");
            server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Source\",\"ServerRelativeUrl\":\"/sites/s\",\"Lists\":[{\"Title\":\"Docs\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/s/Docs\",\"Items\":["
                + "{\"Values\":{\"FileLeafRef\":\"Plans\",\"FSObjType\":1}},"
                + "{\"Values\":{\"FileLeafRef\":\"plan.txt\",\"FileDirRef\":\"/sites/s/Docs/Plans\",\"Modified\":\"2020-03-04T05:06:07Z\"},\"ContentFile\":\"plan\",\"Size\":4},"
                + "{\"Values\":{\"FileLeafRef\":\"notes.txt\"},\"ContentFile\":\"notes\",\"Size\":5}]}]}},"
                + "{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\",\"Lists\":[{\"Title\":\"Documents\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/t/Shared Documents\"}]}}]}");
            var project = await CreateShareProjectAsync(name, server.BaseUrl + "/sites/t/Shared Documents");
            project.MigrationJobType = JobType.SPOnPremises;
            project.AzureStorage.UseFreeAzureStorage = true;
            File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", server.BaseUrl + "/sites/s/Docs," + server.BaseUrl + "/sites/t/Shared Documents" });
            var cookies = new CookieContainer();
            cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
            using (var source = await SPClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/s", new NetworkCredential("admin", "secret", "standin")))
            using (var target = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
            using (var client = new CMPackageCloudStorageClient(target, source, project) { ProgressReporter = new SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }) })
            {
                await client.LoadEntitiesAsync();
                await client.ExecuteAsync();
                return await client.CompleteExecutionAsync();
            }
        }

        /// <summary>With the run's data allowance used up, nothing is uploaded and the job ends at the limit.</summary>
        [Fact]
        public async Task AnUploadStopsWhenTheDataAllowanceIsUsedUp()
        {
            var project = await CreateShareProjectAsync("Limited");
            EvalRestrictor.Open();
            try
            {
                using (var client = new CMPackageCloudStorageClient(null, project) { ProgressReporter = new SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }) })
                {
                    CMPackageCloudUploadStatisticsReport statistics = null;
                    client.StatisticsReporter = new SynchronousProgress<CMPackageCloudUploadStatisticsReport>(r => statistics = r);
                    await client.LoadEntitiesAsync();
                    await client.ExecuteAsync();
                    Assert.Equal(ExecutionResult.EvalLimitReached, await client.CompleteExecutionAsync());
                    Assert.Equal(0, statistics.TotalFilesUploaded);
                }
            }
            finally
            {
                EvalRestrictor.Close();
            }
        }

        /// <summary>
        /// A job cancelled (as the executive cancels the process it is associated with)
        /// uploads nothing, submits no migration job and ends Cancelled. The hub that carries the
        /// cancel request is reached only through hidden strings (its address and header keys).
        /// </summary>
        [Fact]
        public async Task ACancelledJobUploadsNothingAndEndsCancelled()
        {
            var project = await CreateShareProjectAsync("Cancelled");
            using (var client = new CMPackageCloudStorageClient(null, project))
            {
                CMPackageCloudUploadStatisticsReport statistics = null;
                client.StatisticsReporter = new SynchronousProgress<CMPackageCloudUploadStatisticsReport>(r => statistics = r);
                await client.LoadEntitiesAsync();
                ((ICancellable)client).Cancel();
                await client.ExecuteAsync();
                Assert.Equal(ExecutionResult.Cancelled, await client.CompleteExecutionAsync());
                Assert.Equal(0, statistics.TotalFilesUploaded);
                Assert.Equal(Guid.Empty, client.StorageInformation.JobID);
            }
        }

        /// <summary>Validation (names, the default check) finds a file whose name SharePoint refuses.</summary>
        [Fact]
        public async Task ValidationFindsANameSharePointRefuses()
        {
            var project = await CreateShareProjectAsync("Names");
            using (var client = new CMPackageCloudStorageClient(null, project))
            {
                await client.LoadEntitiesAsync();
                Assert.True(await client.ValidateAsync());

                File.WriteAllText(Path.Combine(Product.HistoriesFolderPath, "Names-source", "Reports", "q#2.csv"), "a");
                Assert.False(await client.ValidateAsync());
            }
        }

        internal sealed class SynchronousProgress<T> : IProgress<T>
        {
            private readonly Action<T> _report;

            public SynchronousProgress(Action<T> report)
            {
                _report = report;
            }

            public void Report(T value) => _report(value);
        }
    }
}
