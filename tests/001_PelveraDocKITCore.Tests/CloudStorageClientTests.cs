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
        /// <summary>A file share folder goes into a package on the storage the project names (the local emulator here).</summary>
        [Fact]
        public async Task AFileShareFolderIsPackagedIntoTheProjectsStorage()
        {
            string connection = Environment.GetEnvironmentVariable("AZURE_STORAGE_CONNECTION_STRING") ?? "UseDevelopmentStorage=true";
            var project = new ProjectSettings { Name = "Share" };
            project.AzureStorage.UseFreeAzureStorage = false;
            project.AzureStorage.StorageName = connection;
            await project.SaveAsync();

            string share = Path.Combine(Product.HistoriesFolderPath, "Share-source");
            Directory.CreateDirectory(Path.Combine(share, "Reports"));
            File.WriteAllText(Path.Combine(share, "readme.txt"), "hello");
            File.WriteAllText(Path.Combine(share, "Reports", "q1.csv"), "a,b");
            File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", share + ",https://tenant.example/sites/t/Shared Documents" });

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
                Assert.Equal(new[] { "0/Reports/q1.csv", "0/readme.txt" }, content);

                string manifest = blobs.GetContainerReference(client.StorageInformation.ManifestContainerName).GetBlockBlobReference("Manifest.xml").DownloadText();
                Assert.Contains("Url=\"https://tenant.example/sites/t/Shared Documents/Reports/q1.csv\"", manifest);
                Assert.Contains("FileValue=\"0/readme.txt\"", manifest);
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
