using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using Microsoft.WindowsAzure.Storage.Blob;
using Newtonsoft.Json.Linq;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Builds a migration job's activity log, the file ImportActivityLogFile mounts, from the import
    /// logs the migration job wrote to the package's manifest container: one row per object, keyed
    /// by its id, with the object's status and the log's message.
    /// </summary>
    public sealed class CMPackageImportLogParser : IDisposable
    {
        private const string ErrorEvent = "JobError";
        private readonly CMPackageCloudStorageInformation storageInfo;
        private readonly string activityLogFilePath;
        private readonly List<string> importLogs = new List<string>();

        public CMPackageImportLogParser(CMPackageCloudStorageInformation storageInformation, string logsFolderPath)
        {
            storageInfo = storageInformation;
            activityLogFilePath = Path.Combine(logsFolderPath, string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)storageInfo.JobIndex), Pelvera.DocKIT.UX.View.ata.jhb());
        }

        /// <summary>Downloads the job's import logs; false when there are none or they cannot be read.</summary>
        public async Task<bool> PrepareAsync()
        {
            try
            {
                var container = new CloudBlobContainer(new Uri(storageInfo.ManifestContainerSASUri));
                BlobContinuationToken token = null;
                do
                {
                    var segment = await container.ListBlobsSegmentedAsync($"Import-{storageInfo.JobID}", true, BlobListingDetails.Metadata, null, token, null, null);
                    foreach (var blob in segment.Results)
                    {
                        if (blob is CloudBlockBlob log && log.Name.EndsWith(".log", StringComparison.OrdinalIgnoreCase))
                            importLogs.Add(await ReadAsync(log));
                    }
                    token = segment.ContinuationToken;
                }
                while (token != null);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.General, "Failed to read the import logs.", storageInfo.ManifestContainerName, ex.Message);
                return false;
            }

            return importLogs.Count > 0;
        }

        /// <summary>
        /// An encrypted package's logs are encrypted with its key (AES, the IV in the blob's
        /// metadata).
        /// </summary>
        private async Task<string> ReadAsync(CloudBlockBlob log)
        {
            using (var stream = new MemoryStream())
            {
                await log.DownloadToStreamAsync(stream);
                var content = stream.ToArray();
                string iv;
                if (storageInfo.EncryptionKey != null && log.Metadata.TryGetValue("IV", out iv))
                {
                    using (var aes = Aes.Create())
                    using (var decryptor = aes.CreateDecryptor(storageInfo.EncryptionKey, Convert.FromBase64String(iv)))
                    {
                        content = decryptor.TransformFinalBlock(content, 0, content.Length);
                    }
                }
                return Encoding.UTF8.GetString(content);
            }
        }

        /// <summary>
        /// Every log line is one JSON event; an event naming an object gives that object's row, an
        /// error event marks it cancelled, any other event created.
        /// </summary>
        public Task ParseAsync()
        {
            var rows = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase);
            foreach (var log in importLogs)
            {
                foreach (var line in log.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    JObject entry;
                    try { entry = JObject.Parse(line); }
                    catch (Exception) { continue; }

                    var id = (string)entry["Id"] ?? (string)entry["ObjectId"];
                    if (string.IsNullOrWhiteSpace(id))
                        continue;

                    var failed = string.Equals((string)entry["Event"], ErrorEvent, StringComparison.OrdinalIgnoreCase);
                    string[] previous;
                    // An error stays once logged for an object.
                    if (rows.TryGetValue(id, out previous) && previous[1] == Pelvera.DocKIT.UX.View.TestingReportColumnValue.CANCELLED)
                        continue;
                    rows[id] = new[] { id, failed ? Pelvera.DocKIT.UX.View.TestingReportColumnValue.CANCELLED : ActionResult.CREATED, (string)entry["Message"] ?? string.Empty };
                }
            }

            Directory.CreateDirectory(Path.GetDirectoryName(activityLogFilePath));
            using (var writer = new StreamWriter(activityLogFilePath, false, Encoding.UTF8))
            {
                writer.WriteLine(string.Join(",", Quoted(Pelvera.DocKIT.UX.View.ata.kkw()), Quoted("Status"), Quoted("Remarks")));
                foreach (var row in rows.Values)
                    writer.WriteLine(string.Join(",", Quoted(row[0]), Quoted(row[1]), Quoted(row[2])));
            }
            return Task.CompletedTask;
        }

        private static string Quoted(string value)
        {
            return "\"" + (value ?? string.Empty).Replace("\"", "\"\"") + "\"";
        }

        public void Dispose()
        {
            importLogs.Clear();
        }
    }
}
