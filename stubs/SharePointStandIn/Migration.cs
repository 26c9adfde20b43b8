// Stand-in for SharePoint's migration API (Site.ProvisionMigrationContainers/ProvisionMigrationQueue/
// ProvisionTemporaryAzureContainer/CreateMigrationJob(Encrypted)/GetMigrationJobStatus/DeleteMigrationJob).
// Containers and queues live in the Azure Storage account of the environment variable AZURE_STORAGE_CONNECTION_STRING
// (UseDevelopmentStorage=true, i.e. Azurite on loopback, when it is not set). A job reads the package from the manifest
// container (Manifest.xml, and UserGroup.xml for authors; the other schema files are not needed to import) and the files
// from the data container, imports lists, folders, files and list items into the site's data, writes its import log
// (Import-<job id>-1.log, one JSON line per object) to the manifest container and reports on the job's queue as JSON
// messages: JobQueued, JobLogFileCreate, JobStart, JobProgress, JobError, JobEnd. With an encryption key, blobs are read
// and the log and messages are written AES-256-CBC encrypted (the IV in the blob's metadata "IV", or in the message).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using System.Xml.Linq;
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Blob;
using Microsoft.WindowsAzure.Storage.Queue;
using Newtonsoft.Json;

namespace SharePointStandIn
{
    internal sealed class MigrationJobs
    {
        private const int None = 0, Queued = 2, Processing = 4;
        private readonly StandInServer _server;
        private readonly ConcurrentDictionary<Guid, int> _states = new ConcurrentDictionary<Guid, int>();

        public MigrationJobs(StandInServer server) { _server = server; }

        private static CloudStorageAccount Account => CloudStorageAccount.Parse(Environment.GetEnvironmentVariable("AZURE_STORAGE_CONNECTION_STRING") ?? "UseDevelopmentStorage=true");

        private static string ContainerSas(CloudBlobContainer c)
        {
            c.CreateIfNotExistsAsync().GetAwaiter().GetResult();
            return c.Uri + c.GetSharedAccessSignature(new SharedAccessBlobPolicy
            {
                Permissions = SharedAccessBlobPermissions.Read | SharedAccessBlobPermissions.Write | SharedAccessBlobPermissions.List | SharedAccessBlobPermissions.Delete | SharedAccessBlobPermissions.Create | SharedAccessBlobPermissions.Add,
                SharedAccessExpiryTime = DateTimeOffset.UtcNow.AddDays(30)
            });
        }

        public Dictionary<string, object> ProvisionContainers()
        {
            var blobs = Account.CreateCloudBlobClient(); var id = Guid.NewGuid().ToString("N");
            var key = new byte[32]; using (var rng = RandomNumberGenerator.Create()) rng.GetBytes(key);
            return new Dictionary<string, object>
            {
                ["DataContainerUri"] = ContainerSas(blobs.GetContainerReference("spmigdata" + id)),
                ["MetadataContainerUri"] = ContainerSas(blobs.GetContainerReference("spmigmeta" + id)),
                ["EncryptionKey"] = Convert.ToBase64String(key)
            };
        }

        public Dictionary<string, object> ProvisionTemporaryContainer()
            => new Dictionary<string, object> { ["Uri"] = ContainerSas(Account.CreateCloudBlobClient().GetContainerReference("sptemp" + Guid.NewGuid().ToString("N"))) };

        public Dictionary<string, object> ProvisionQueue()
        {
            var q = Account.CreateCloudQueueClient().GetQueueReference("spmigqueue" + Guid.NewGuid().ToString("N"));
            q.CreateIfNotExistsAsync().GetAwaiter().GetResult();
            var sas = q.GetSharedAccessSignature(new SharedAccessQueuePolicy
            {
                Permissions = SharedAccessQueuePermissions.Read | SharedAccessQueuePermissions.Add | SharedAccessQueuePermissions.Update | SharedAccessQueuePermissions.ProcessMessages,
                SharedAccessExpiryTime = DateTimeOffset.UtcNow.AddDays(30)
            });
            return new Dictionary<string, object> { ["JobQueueUri"] = q.Uri + sas };
        }

        public Guid Create(SiteData site, Guid webId, string sourceUri, string manifestUri, string queueUri, byte[] key, int userId)
        {
            var web = webId == Guid.Empty ? site.RootWeb : _server.Store.AllWebs().Where(x => x.site == site).Select(x => x.web).FirstOrDefault(w => w.Id == webId);
            if (web == null) throw new ArgumentException("The web " + webId + " is not in this site.");
            if (string.IsNullOrEmpty(sourceUri) || string.IsNullOrEmpty(manifestUri)) throw new ArgumentException("The source and manifest container URIs are required.");
            var job = new Job
            {
                Id = Guid.NewGuid(), Site = site, Web = web, UserId = userId, Key = key,
                Source = new CloudBlobContainer(new Uri(sourceUri)), Manifest = new CloudBlobContainer(new Uri(manifestUri)),
                Queue = string.IsNullOrEmpty(queueUri) ? null : new CloudQueue(new Uri(queueUri))
            };
            _states[job.Id] = Queued;
            Task.Run(() => RunAsync(job));
            return job.Id;
        }

        public int Status(Guid id) => _states.TryGetValue(id, out var s) ? s : None;

        public bool Delete(Guid id) => _states.TryRemove(id, out _);

        private sealed class Job
        {
            public Guid Id; public SiteData Site; public WebData Web; public int UserId; public byte[] Key;
            public CloudBlobContainer Source, Manifest; public CloudQueue Queue;
            public long Files, Bytes, Objects, Expected, Errors, Warnings;
            public readonly Dictionary<string, long> ByType = new Dictionary<string, long>();
            public readonly StringBuilder Log = new StringBuilder();
            public readonly Dictionary<string, string> Logins = new Dictionary<string, string>();
        }

        private async Task RunAsync(Job job)
        {
            var logName = "Import-" + job.Id + "-1.log";
            try
            {
                await ReportAsync(job, "JobQueued", null);
                _states[job.Id] = Processing;
                await ReportAsync(job, "JobLogFileCreate", new Dictionary<string, object> { ["FileName"] = logName });
                await ReportAsync(job, "JobStart", null);
                var userGroup = await ReadXmlAsync(job, job.Manifest, "UserGroup.xml", false);
                foreach (var u in userGroup?.Descendants().Where(e => e.Name.LocalName == "User") ?? Enumerable.Empty<XElement>())
                    job.Logins[(string)u.Attribute("Id") ?? ""] = (string)u.Attribute("Login");
                var manifest = await ReadXmlAsync(job, job.Manifest, "Manifest.xml", true);
                var objects = manifest.Root.Elements().Where(e => e.Name.LocalName == "SPObject").ToList();
                job.Expected = objects.Count;
                foreach (var o in objects)
                {
                    await ImportAsync(job, o);
                    if (job.Objects % 100 == 0) await ReportAsync(job, "JobProgress", Counters(job));
                }
                lock (_server.Sync) _server.Store.Save();
                await WriteLogAsync(job, logName);
                _states[job.Id] = None;
                await ReportAsync(job, "JobEnd", Counters(job));
            }
            catch (Exception ex)
            {
                job.Errors++;
                job.Log.AppendLine(JsonConvert.SerializeObject(new { Event = "JobError", Time = Now(), Message = ex.Message }));
                try
                {
                    await WriteLogAsync(job, logName);
                    await ReportAsync(job, "JobError", new Dictionary<string, object> { ["ErrorCode"] = "-2146232832", ["ErrorType"] = ex.GetType().Name, ["Message"] = ex.Message });
                    _states[job.Id] = None;
                    await ReportAsync(job, "JobEnd", Counters(job));
                }
                catch (Exception) { }
                finally { _states[job.Id] = None; }
            }
        }

        private async Task ImportAsync(Job job, XElement o)
        {
            var el = o.Elements().FirstOrDefault();
            var kind = el?.Name.LocalName ?? "";
            var type = "SP" + kind;
            var url = (string)o.Attribute("Url") ?? (string)el?.Attribute("Url") ?? (string)el?.Attribute("FileUrl") ?? "";
            var id = (string)o.Attribute("Id") ?? (string)el?.Attribute("Id");
            try
            {
                byte[] content = null;
                if (kind == "File") content = await ReadBlobAsync(job, job.Source, (string)el.Attribute("FileValue") ?? throw new InvalidDataException("The file " + url + " names no FileValue."));
                lock (_server.Sync) Apply(job, el, content);
                if (content != null) { job.Files++; job.Bytes += content.LongLength; }
                job.ByType[type] = (job.ByType.TryGetValue(type, out var c) ? c : 0) + 1;
                job.Log.AppendLine(JsonConvert.SerializeObject(new { Event = "JobProgress", Time = Now(), Id = id, ObjectType = type, Url = url, Message = "Imported" }));
            }
            catch (Exception ex)
            {
                job.Errors++;
                job.Log.AppendLine(JsonConvert.SerializeObject(new { Event = "JobError", Time = Now(), Id = id, ObjectType = type, Url = url, Message = ex.Message }));
                await ReportAsync(job, "JobError", new Dictionary<string, object> { ["ObjectType"] = type, ["Url"] = url, ["Id"] = id, ["ErrorCode"] = "-2147024809", ["ErrorType"] = ex.GetType().Name, ["Message"] = ex.Message });
            }
            job.Objects++;
        }

        /// <summary>Carries one manifest object into the site's data (called under the server's lock).</summary>
        private void Apply(Job job, XElement el, byte[] content)
        {
            var s = _server.Store; var c = _server.Content; var web = job.Web;
            string A(string name) => (string)el.Attribute(name);
            string Full(string rel) => Store.Combine(web.ServerRelativeUrl, rel);
            ListData ListFor(string listId, string full)
            {
                var l = Guid.TryParse(listId ?? "", out var g) ? web.Lists.FirstOrDefault(x => x.Id == g) : null;
                return l ?? web.Lists.Where(x => string.Equals(full, x.RootFolderUrl, StringComparison.OrdinalIgnoreCase) || full.StartsWith(x.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase))
                    .OrderByDescending(x => x.RootFolderUrl.Length).FirstOrDefault() ?? throw new InvalidOperationException("No list of the web holds " + full + ".");
            }
            ItemData item = null; ListData list = null;
            var values = new Dictionary<string, object>();
            switch (el.Name.LocalName)
            {
                case "List":
                case "DocumentLibrary":
                    {
                        var full = Full(A("RootFolderUrl") ?? A("Title"));
                        if (web.Lists.Any(x => (Guid.TryParse(A("Id") ?? "", out var g) && x.Id == g) || string.Equals(x.RootFolderUrl, full, StringComparison.OrdinalIgnoreCase))) break;
                        var l = s.AddList(web, A("Title"), A("RootFolderUrl"), int.TryParse(A("BaseTemplate"), out var t) ? t : el.Name.LocalName == "DocumentLibrary" ? 101 : 100);
                        if (Guid.TryParse(A("Id") ?? "", out var id)) l.Id = id;
                        break;
                    }
                case "Folder":
                    {
                        var full = Full(A("Url"));
                        list = ListFor(A("ContainingDocumentLibrary"), full);
                        item = c.EnsureFolder(list, full, job.UserId);
                        break;
                    }
                case "File":
                    {
                        var full = Full(A("Url"));
                        list = ListFor(A("ListId"), full);
                        item = c.SaveFile(list, full, content, true, job.UserId, A("CheckinComment") ?? "");
                        break;
                    }
                case "ListItem":
                    {
                        var dir = A("DirName"); var fileUrl = A("FileUrl");
                        list = ListFor(A("ParentListId"), Full(fileUrl ?? dir ?? ""));
                        foreach (var f in el.Elements().Where(e => e.Name.LocalName == "Fields").Elements().Where(e => e.Name.LocalName == "Field"))
                            if (f.Attribute("Name") != null) values[(string)f.Attribute("Name")] = (string)f.Attribute("Value");
                        if (!string.IsNullOrEmpty(fileUrl))
                        {
                            var full = Full(fileUrl);
                            item = list.Items.FirstOrDefault(i => string.Equals(i.FileRef, full, StringComparison.OrdinalIgnoreCase))
                                ?? (A("DocType") == "Folder" ? c.EnsureFolder(list, full, job.UserId) : throw new FileNotFoundException("The file " + full + " of the list item is not in the package's lists."));
                        }
                        else item = c.AddItem(list, string.IsNullOrEmpty(dir) ? null : Full(dir), new Dictionary<string, object>(), job.UserId);
                        break;
                    }
            }
            if (item == null) return;
            if (DateTime.TryParse(A("TimeCreated"), null, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out var created)) values["Created"] = created;
            if (DateTime.TryParse(A("TimeLastModified"), null, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out var modified)) values["Modified"] = modified;
            if (job.Logins.TryGetValue(A("Author") ?? "", out var author) && author != null) values["Author"] = s.EnsureUser(job.Site, author).Id;
            if (job.Logins.TryGetValue(A("ModifiedBy") ?? "", out var editor) && editor != null) values["Editor"] = s.EnsureUser(job.Site, editor).Id;
            foreach (var keep in new[] { "Modified", "Editor" }) if (!values.ContainsKey(keep) && item.Values.TryGetValue(keep, out var v)) values[keep] = v;
            c.Update(list, item, values, job.UserId, false);
        }

        private static Dictionary<string, object> Counters(Job job) => new Dictionary<string, object>
        {
            ["FilesCreated"] = job.Files.ToString(), ["BytesProcessed"] = job.Bytes.ToString(), ["ObjectsProcessed"] = job.Objects.ToString(),
            ["TotalExpectedSPObjects"] = job.Expected.ToString(), ["TotalErrors"] = job.Errors.ToString(), ["TotalWarnings"] = job.Warnings.ToString(),
            ["CreatedOrUpdatedFileStatsBySize"] = "{}",
            ["ObjectsStatsByType"] = JsonConvert.SerializeObject(job.ByType.ToDictionary(kv => kv.Key, kv => new { Count = kv.Value, TotalTime = 0, AccumulatedVersions = 0, ObjectsWithVersions = 0 }))
        };

        private static string Now() => DateTime.UtcNow.ToString("MM/dd/yyyy HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture);

        /// <summary>Puts one event on the job's queue; encrypted with the job's key when it has one.</summary>
        private static async Task ReportAsync(Job job, string name, Dictionary<string, object> extra)
        {
            if (job.Queue == null) return;
            var m = new Dictionary<string, object> { ["Event"] = name, ["JobId"] = job.Id.ToString(), ["Time"] = Now(), ["TotalRetryCount"] = "0", ["CorrelationId"] = job.Id.ToString() };
            if (name == "JobQueued" || name == "JobStart")
            {
                m["SiteId"] = job.Site.Id.ToString(); m["DBId"] = Guid.Empty.ToString();
                if (name == "JobStart") { m["WebId"] = job.Web.Id.ToString(); m["FarmId"] = Guid.Empty.ToString(); m["ServerId"] = Guid.Empty.ToString(); m["SubscriptionId"] = Guid.Empty.ToString(); }
            }
            foreach (var kv in extra ?? new Dictionary<string, object>()) m[kv.Key] = kv.Value;
            var text = JsonConvert.SerializeObject(m);
            if (job.Key != null)
            {
                var content = Encrypt(job.Key, Encoding.UTF8.GetBytes(text), out var iv);
                text = JsonConvert.SerializeObject(new Dictionary<string, object> { ["Label"] = "Encrypted", ["JobId"] = job.Id.ToString(), ["IV"] = Convert.ToBase64String(iv), ["Content"] = Convert.ToBase64String(content) });
            }
            await job.Queue.AddMessageAsync(new CloudQueueMessage(text));
        }

        private static async Task WriteLogAsync(Job job, string name)
        {
            var blob = job.Manifest.GetBlockBlobReference(name);
            var bytes = Encoding.UTF8.GetBytes(job.Log.ToString());
            if (job.Key != null) { bytes = Encrypt(job.Key, bytes, out var iv); blob.Metadata["IV"] = Convert.ToBase64String(iv); }
            await blob.UploadFromByteArrayAsync(bytes, 0, bytes.Length);
        }

        private static async Task<byte[]> ReadBlobAsync(Job job, CloudBlobContainer container, string name)
        {
            var blob = container.GetBlockBlobReference(name);
            await blob.FetchAttributesAsync();
            var bytes = new byte[blob.Properties.Length];
            await blob.DownloadToByteArrayAsync(bytes, 0);
            if (job.Key != null && blob.Metadata.TryGetValue("IV", out var iv))
                using (var aes = Aes.Create())
                using (var d = aes.CreateDecryptor(job.Key, Convert.FromBase64String(iv)))
                    bytes = d.TransformFinalBlock(bytes, 0, bytes.Length);
            return bytes;
        }

        private static async Task<XDocument> ReadXmlAsync(Job job, CloudBlobContainer container, string name, bool required)
        {
            if (!required && !await container.GetBlockBlobReference(name).ExistsAsync()) return null;
            using (var ms = new MemoryStream(await ReadBlobAsync(job, container, name))) return XDocument.Load(ms);
        }

        private static byte[] Encrypt(byte[] key, byte[] data, out byte[] iv)
        {
            using (var aes = Aes.Create())
            {
                aes.Key = key; aes.GenerateIV(); iv = aes.IV;
                using (var e = aes.CreateEncryptor()) return e.TransformFinalBlock(data, 0, data.Length);
            }
        }
    }
}
