using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Blob;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class CloudStorageClientTests
    {
        private static readonly string Connection = Environment.GetEnvironmentVariable("AZURE_STORAGE_CONNECTION_STRING") ?? "UseDevelopmentStorage=true";

        /// <summary>A project whose batch file sends a file share folder of two files to a library.</summary>
        private static async Task<ProjectSettings> CreateShareProjectAsync(string name)
        {
            var project = new ProjectSettings { Name = name };
            project.AzureStorage.UseFreeAzureStorage = false;
            project.AzureStorage.StorageName = Connection;
            await project.SaveAsync();

            string share = Path.Combine(Product.HistoriesFolderPath, name + "-source");
            Directory.CreateDirectory(Path.Combine(share, "Reports"));
            File.WriteAllText(Path.Combine(share, "readme.txt"), "hello");
            File.WriteAllText(Path.Combine(share, "Reports", "q1.csv"), "a,b");
            File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", share + ",https://tenant.example/sites/t/Shared Documents" });
            return project;
        }

        /// <summary>A file share folder goes into a package on the storage the project names (the local emulator here).</summary>
        [Fact]
        public async Task AFileShareFolderIsPackagedIntoTheProjectsStorage()
        {
            string connection = Connection;
            var project = await CreateShareProjectAsync("Share");

            using (var client = new CMPackageCloudStorageClient(null, project))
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

            // The uploads stand in the job's activity log, from which the activity report is made;
            // no migration job has imported them, so each is reported as failed.
            using (var generator = new ActivityLogGenerator(JobType.Office365, project.TimestampLogsFolder))
            {
                Assert.True(await generator.PrepareAsync());
                await generator.GenerateAsync();
            }
            var rows = File.ReadAllLines(Path.Combine(project.TimestampLogsFolder, "DockitActivity.csv"));
            Assert.Equal(3, rows.Length);
            Assert.Contains(rows, r => r.Contains("Shared Documents/Share-source/Reports/q1.csv") && r.Contains("\"Failed\""));
        }

        /// <summary>With the run's data allowance used up, nothing is uploaded and the job ends at the limit.</summary>
        [Fact]
        public async Task AnUploadStopsWhenTheDataAllowanceIsUsedUp()
        {
            var project = await CreateShareProjectAsync("Limited");
            EvalRestrictor.Open();
            try
            {
                using (var client = new CMPackageCloudStorageClient(null, project))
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

        private sealed class SynchronousProgress<T> : IProgress<T>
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
