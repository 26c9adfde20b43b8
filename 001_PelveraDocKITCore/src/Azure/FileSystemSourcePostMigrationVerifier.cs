/*
 * Verifies, after a migration, that the records read from a SQLite registry store exist at their
 * SharePoint targets, and lists the ones that do not. MountAsync must run first: it opens the
 * store and creates a UTF-8 list file next to it. CommenceAsync then streams each record through
 * DismountAsync, which queries the target with CAML, tries to create a missing entry through a
 * REST post, and appends records that are still missing to the list file before the store is
 * closed. Cancel signals the token shared with the store service, and Dispose releases the store,
 * the writer and the stream.
 */
using System;
using System.Data.Common;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Checks the migrated records against the target and writes the ones
    /// that are still missing to a list file.
    /// </summary>
    public class FileSystemSourcePostMigrationVerifier : IDisposable
    {
        #region Properties

        /// <summary>
        /// Used for reporting progress changes.
        /// </summary>
        public IProgress<double> ProgressReporter { get; set; }

        #endregion Properties
        #region Fields

        // The SharePoint context.
        private readonly SPOnlineClaimsContext _context;

        /// <summary>
        /// Used to cancel the running tasks.
        /// </summary>
        private readonly CancellationTokenSource _cancelSource;

        // The migration config settings used.
        private readonly ProjectSettings _settings;

        // The registry store used by this migration.
        private readonly string _registryStore;

        // The store responsible for returning all the record items.
        private readonly SQLiteRegistryService _sqliteRegistryService;

        // The file stream.
        private Stream _writerStream;

        // The text writer.
        private StreamWriter _writer;

        // The target folder last found missing; items beneath it are skipped.
        private string _previousTargetFolderUrl = string.Empty;

        // Counts the cancellation requests.
        private int _executeFlag;

        // The path of the list file.
        private string _loggedFile;

        #endregion Fields

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="FileSystemSourcePostMigrationVerifier" /> class.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <param name="settings">The settings.</param>
        /// <param name="registryStoreFullName">The registry store file.</param>
        public FileSystemSourcePostMigrationVerifier(SPOnlineClaimsContext context, ProjectSettings settings, string registryStoreFullName)
        {
            _context = context;
            _settings = settings;
            _cancelSource = new CancellationTokenSource();
            _registryStore = registryStoreFullName;
            // The store service receives the token of _cancelSource, so a later call to Cancel
            // reaches any store operation that observes that token.
            _sqliteRegistryService = new SQLiteRegistryService(_registryStore, _cancelSource.Token);
        }
        #endregion Constructor

        #region Methods

        #region Streaming Operations

        /// <summary>
        /// Opens the registry store and the list file necessary to begin task execution.
        /// </summary>
        public async Task<bool> MountAsync()
        {
            // Returns false without throwing when the store file does not exist, when the store
            // fails to open, or when any step throws. Each of these cases is logged, and _writer
            // then stays null.
            try
            {
                var info = new FileInfo(_registryStore);
                // The file check comes first, so a missing store is reported as a not-found error
                // and OpenRegistryStoreAsync is never called.
                var flag = info.Exists;
                if (flag)
                    flag = await _sqliteRegistryService.OpenRegistryStoreAsync();

                if (flag)
                {
                    // The list file is created in the same directory as the registry store, with
                    // the store's file name embedded in its own name.
                    var directoryName = info.Directory.FullName;
                    // The name embeds the local time in a form file names allow.
                    _loggedFile = Path.Combine(directoryName,
                        $"azure-{info.Name}-{DateTime.Now:yyyyMMddHHmmss}.list");
                    // FileShare.Read lets other processes read the list file while this instance
                    // holds it open for writing.
                    _writerStream = new FileStream(_loggedFile, FileMode.OpenOrCreate, FileAccess.ReadWrite,
                        FileShare.Read);
                    _writer = new StreamWriter(_writerStream, System.Text.Encoding.UTF8);
                    // The list file starts with this header line, so it is never empty even when
                    // every record is found.
                    await _writer.WriteLineAsync(Strings.DebugInformation);

                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, Strings.InitProcess, Strings.RecordDump, _loggedFile, Strings.Started);
                    return true;
                }

                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.InitProcess, Strings.RecordDump, Strings.AzureLogFileNotFound, _registryStore);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.InitProcess, Strings.RecordDump, _registryStore, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Reads all records from the registry store and verifies each of them.
        /// </summary>
        /// <returns></returns>
        public async Task CommenceAsync()
        {
            try
            {
                // Strings.Structure holds the query that selects the records. Each row is turned
                // into a RecordEntity through ReadEntity and passed to DismountAsync as it is
                // read.
                using (var command = new System.Data.SQLite.SQLiteCommand(Strings.Structure))
                {
                    // The records are handled one at a time in the reader callback, so
                    // _previousTargetFolderUrl reflects the records already seen in read order.
                    // The skip rule in DismountAsync depends on folders being read before their
                    // children.
                    var rowCount = await _sqliteRegistryService.ExecuteReaderAsync<RecordEntity>(command, entity => DismountAsync(entity));
                    // The row count is written only when tracing is enabled, because the lambda is
                    // handed to LogService.Trace.
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Strings.InitProcess, Strings.RecordCountProcess, string.Format(Strings.RecordDumpCount, rowCount)));
                }
            }
            catch (Exception ex)
            {
                // The exception is logged and not rethrown, so the store is still released and
                // closed below even when reading fails partway.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.InitProcess, Strings.RecordDumpFailure, ex.Message);
            }

            // Triggers are released before CloseAsync, so they are handled while the store is
            // still open.
            _sqliteRegistryService.ReleaseAllTriggersIfRequired();
            await _sqliteRegistryService.CloseAsync();
        }
        #endregion Streaming Operations

        #region Verifiers
        /// <summary>
        /// Returns true for every record, even when the check throws. Errors are logged against the
        /// record's list id, so one bad record never ends the pass over the store.
        /// </summary>
        private async Task<bool> DismountAsync(RecordEntity entity)
        {
            try
            {
                // Skip any record whose target URL lies beneath the folder last found missing and
                // not created; each child would fail the same way, so only the folder itself goes
                // to the list file. The prefix match ignores case and ends at a separator, so a
                // sibling whose name merely starts with the same text is still checked.
                if (!(!string.IsNullOrWhiteSpace(_previousTargetFolderUrl) && entity.TargetItemUrl.StartsWith(_previousTargetFolderUrl + "/", StringComparison.InvariantCultureIgnoreCase)))
                {
                    // The comparison with Strings.FolderText is ordinal and case-sensitive. Any
                    // other ItemType value, including an empty one, is checked as a list item.
                    var isDirectory = entity.ItemType == Strings.FolderText;
                    bool available;
                    if (isDirectory)
                        available = await EnsureListFolderAvailabilityAsync(entity);
                    else
                        available = await EnsureListItemAvailabilityAsync(entity);

                    // Any failure inside the availability checks leaves available false, so a
                    // record whose check failed is written to the list file the same as one that
                    // is truly missing.
                    if (!available)
                    {
                        // Only missing folders set the skip prefix, so a missing file never causes
                        // later records to be skipped. The prefix is never cleared; it is only
                        // replaced by the next missing folder.
                        if (isDirectory)
                            _previousTargetFolderUrl = entity.TargetFolderUrl;
                        // Each record that is still missing after the create attempt becomes one
                        // line in the list file.
                        WriteLine(entity);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(entity.ListId, Strings.InitProcess, Strings.ExecuteProcess, entity.Source, entity.TargetItemUrl, ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Looks up the folder with a CAML query. If the lookup returns no document, CreateFolder
        /// is called, and the created item's document is read in its place. The result is the
        /// boolean in RowAttribute under the Rs node. If no document can be obtained, or either
        /// node is absent, the result is false.
        /// </summary>
        private async Task<bool> EnsureListFolderAvailabilityAsync(RecordEntity entity)
        {
            var available = false;
            try
            {
                // Percent-encodes the characters that a URI does not allow, so "/Docs/My File"
                // becomes "/Docs/My%20File" before it is quoted into the query.
                var origin = Uri.EscapeUriString(entity.TargetItemUrl);
                // The trailing slash is trimmed, so "/sites/a/" and "/sites/a" produce the same
                // query.
                var caml = string.Format(Strings.QueryFolderExistenceStatement, entity.WebServerRelativeUrl.TrimEnd('/'), origin.Quoted());
                var document = await _context.GetDocumentAsync(caml, false).ConfigureAwait(false);
                if (document == null)
                    document = await CreateFolder(entity);

                if (document == null)
                {
                    LogService.ActiveLogWriter.WriteWarning(entity.ListId, Strings.InitProcess, Strings.ValidateProcess, entity.TargetItemUrl, Strings.CamlQueryListItemQueryFailureUnknown);
                }
                else
                {
                    // If Rs is missing, child is null and the next line throws. The catch below
                    // logs it, and the folder counts as unavailable.
                    var child = document.CreateNavigator().SelectSingleNode(SPOnlineClaimsContext.Rs,
                        SPOnlineClaimsContext.DefaultNamespaces);
                    available = child.SelectSingleNode(SPOnlineClaimsContext.RowAttribute, SPOnlineClaimsContext.DefaultNamespaces).ValueAsBoolean;
                    // Strings.Valid is traced whenever the node was read, including when the value
                    // read was false.
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(entity.ListId, Strings.InitProcess, Strings.ValidateProcess, entity.TargetItemUrl, Strings.Valid));
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(entity.ListId, Strings.InitProcess, Strings.ValidateProcess, entity.TargetItemUrl, ex.Message);
            }
            return available;
        }

        /// <summary>
        /// Follows the same steps as EnsureListFolderAvailabilityAsync, but with the item query,
        /// CreateItemFolder as the fallback, and the item-validation process name in the logs.
        /// </summary>
        private async Task<bool> EnsureListItemAvailabilityAsync(RecordEntity entity)
        {
            var available = false;
            try
            {
                var origin = Uri.EscapeUriString(entity.TargetItemUrl);
                // The item lookup uses Strings.CamlQueryListItemContains. Web path trimming and
                // URL quoting are the same as in the folder check.
                var caml = string.Format(Strings.CamlQueryListItemContains, entity.WebServerRelativeUrl.TrimEnd('/'), origin.Quoted());
                var document = await _context.GetDocumentAsync(caml, false).ConfigureAwait(false);
                if (document == null)
                    document = await CreateItemFolder(entity);

                if (document == null)
                {
                    LogService.ActiveLogWriter.WriteWarning(entity.ListId, Strings.InitProcess, Strings.ValidateItemProcess, entity.TargetItemUrl, Strings.CamlQueryListItemQueryFailureUnknown);
                }
                else
                {
                    var child = document.CreateNavigator().SelectSingleNode(SPOnlineClaimsContext.Rs,
                        SPOnlineClaimsContext.DefaultNamespaces);
                    // A missing Rs or RowAttribute node throws here and is logged below, leaving
                    // available false.
                    available = child.SelectSingleNode(SPOnlineClaimsContext.RowAttribute, SPOnlineClaimsContext.DefaultNamespaces).ValueAsBoolean;
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(entity.ListId, Strings.InitProcess, Strings.ValidateItemProcess, entity.TargetItemUrl, Strings.Valid));
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(entity.ListId, Strings.InitProcess, Strings.ValidateItemProcess, entity.TargetItemUrl, ex.Message);
            }
            return available;
        }

        /// <summary>
        /// Creates the configured folder.
        /// </summary>
        /// <param name="entity">The entity.</param>
        /// <returns></returns>
        private async Task<XPathDocument> CreateFolder(RecordEntity entity)
        {
            try
            {
                // The post goes to the endpoint built from the web URL and the list id, so the
                // folder is created in the record's own list.
                var resolveFormUri = string.Format(Strings.ProcessPathResolveStatement, entity.WebUrl, entity.ListId);

                // A form digest is required on the post. The one in use may be replaced from the
                // response further down.
                var requestDigest = await _context.GetFormDigestAsync().ConfigureAwait(false);
                // If the URL has no Strings.Solidus, LastIndexOf returns -1 and Substring throws.
                // The catch then logs the error and the method returns null.
                var parent = entity.TargetItemUrl.Substring(0, entity.TargetItemUrl.LastIndexOf(Strings.Solidus)); //parent item without /
                // For "/sites/a/Docs/A/B", parent is "/sites/a/Docs/A". Removing it leaves "/B",
                // and trimming slashes gives the folder name "B".
                var item = entity.TargetItemUrl.Replace(parent, "").Trim('/');

                // The JSON body carries the folder type value, the parent path and the formatted
                // folder name, serialized through the generic contract models.
                var content = new System.Net.Http.StringContent(Newtonsoft.Json.JsonConvert.SerializeObject(new ContentDataContractModel<FolderData<WebDataContract<string>, string, string>>(new FolderData<WebDataContract<string>, string, string>(new WebDataContract<string>(Strings.FolderCreateJsonTypeValue), parent,
                                    string.Format(Strings.NamedFolderCreateText, item)))), System.Text.Encoding.UTF8,
                            Strings.JsonMediaType);
                content.Headers.Add(Strings.DigestValueText, requestDigest);
                content.Headers.Add(Strings.Properties, Strings.PropertiesValue);
                content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue(Strings.JsonMediaType);

                // Adds the OData parameter from Strings.OdataUrlText and Strings.VerboseText to
                // the JSON content type, which was set explicitly on the line above.
                content.Headers.ContentType.Parameters.Add(
                    new System.Net.Http.Headers.NameValueHeaderValue(Strings.OdataUrlText, Strings.VerboseText));

                // Disposing the response here is done only after the follow-up query has
                // completed, because that query is awaited inside the using block.
                using (var response = await _context.PostAsync(resolveFormUri, content))
                    if (response.IsSuccessStatusCode)
                    {
                        var doc = new XPathDocument(await response.Content.ReadAsStreamAsync());
                        var zom = doc.CreateNavigator().Select(SPOnlineClaimsContext.Rs, SPOnlineClaimsContext.DefaultNamespaces);
                        if (zom.MoveNext())
                        {
                            // The new item's id is read as an integer from the first Rs row. It is
                            // then used to query the created item, and that result takes the place
                            // of the failed lookup.
                            var listItemId = zom.Current.SelectSingleNode(SPOnlineClaimsContext.MiddleRowAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(Strings.NoIdAssignedText).ValueAsInt;
                            // This query goes through SPOnlineClaimsContext.CurrentContext, not
                            // the _context field, and passes true where the lookups pass false.
                            return await
                                SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(
                                    string.Format(Strings.CamlQueryListItemXml, entity.WebUrl, entity.ListId,
                                        listItemId), true);
                        }

                        // This line is reached only when the response has no Rs row. The form
                        // digest is cached from that response, and the method then returns null.
                        _context.CacheFormDigestIfAvailable(response);
                    }
                    else
                        LogService.ActiveLogWriter.WriteError(entity.ListId, Strings.InitProcess, Strings.CreateFolderProcess, entity.TargetItemUrl, Strings.Ineffective);
            }
            catch (Exception ex)
            {
                // Errors are logged with Guid.Empty, not with the list id, so they are not tied to
                // the record's list.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.InitProcess, Strings.CreateFolderProcess, entity.TargetItemUrl, ex.Message);
            }
            return default(XPathDocument);
        }

        /// <summary>
        /// Creates the folder for an item that could not be found.
        /// </summary>
        /// <param name="entity">The entity.</param>
        /// <returns></returns>
        private async Task<XPathDocument> CreateItemFolder(RecordEntity entity)
        {
            // Builds and sends the same folder-creation request as CreateFolder, naming the last
            // path segment of TargetItemUrl under its parent. The only differences are the process
            // name written to the logs.
            try
            {
                var resolveFormUri = string.Format(Strings.ProcessPathResolveStatement, entity.WebUrl, entity.ListId);

                var requestDigest = await _context.GetFormDigestAsync().ConfigureAwait(false);
                // Throws when TargetItemUrl has no Strings.Solidus; the exception is caught below,
                // and the method returns null.
                var parent = entity.TargetItemUrl.Substring(0, entity.TargetItemUrl.LastIndexOf(Strings.Solidus));
                var item = entity.TargetItemUrl.Replace(parent, "").Trim('/');

                var content = new System.Net.Http.StringContent(Newtonsoft.Json.JsonConvert.SerializeObject(new ContentDataContractModel<FolderData<WebDataContract<string>, string, string>>(new FolderData<WebDataContract<string>, string, string>(new WebDataContract<string>(Strings.FolderCreateJsonTypeValue), parent,
                                    string.Format(Strings.NamedFolderCreateText, item)))), System.Text.Encoding.UTF8,
                            Strings.JsonMediaType);
                content.Headers.Add(Strings.DigestValueText, requestDigest);
                content.Headers.Add(Strings.Properties, Strings.PropertiesValue);
                content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue(Strings.JsonMediaType);

                content.Headers.ContentType.Parameters.Add(
                    new System.Net.Http.Headers.NameValueHeaderValue(Strings.OdataUrlText, Strings.VerboseText));

                using (var response = await _context.PostAsync(resolveFormUri, content))
                    if (response.IsSuccessStatusCode)
                    {
                        var doc = new XPathDocument(await response.Content.ReadAsStreamAsync());
                        var rows = doc.CreateNavigator().Select(SPOnlineClaimsContext.Rs, SPOnlineClaimsContext.DefaultNamespaces);
                        if (rows.MoveNext())
                        {
                            // Reads the id of the created item from the first row and queries that
                            // item, so the caller gets a document in the same form as a successful
                            // lookup.
                            var listItemId = rows.Current.SelectSingleNode(SPOnlineClaimsContext.MiddleRowAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(Strings.NoIdAssignedText).ValueAsInt;
                            return await
                                SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(
                                    string.Format(Strings.CamlQueryListItemXml, entity.WebUrl, entity.ListId,
                                        listItemId), true);
                        }

                        // This line is reached only when the response had no rows. The digest is
                        // cached, and null is returned.
                        _context.CacheFormDigestIfAvailable(response);
                    }
                    else
                        LogService.ActiveLogWriter.WriteError(entity.ListId, Strings.InitProcess, Strings.CreateItemFolderProcess, entity.TargetItemUrl, Strings.Ineffective);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.InitProcess, Strings.CreateItemFolderProcess, entity.TargetItemUrl, ex.Message);
            }
            return default(XPathDocument);
        }
        #endregion Verifiers

        #region Helpers

        /// <summary>
        /// Writes the source of the record and its target location to the list file.
        /// </summary>
        /// <param name="entity"></param>
        /// <returns></returns>
        private void WriteLine(RecordEntity entity)
        {
            try
            {
                _writer.WriteLine(string.Format(Strings.FormatHasBeenStagedAtLocation, entity.Source.DoubleQuoted(), new Uri(new Uri(entity.WebUrl), entity.TargetFolderUrl).AbsoluteUri));
                // Flushing after each line keeps every line already written in the file, even if
                // the process stops before Dispose.
                _writer.Flush();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.StagingProcess, Strings.RecordDumpException, entity.Source, entity.TargetItemUrl, ex.Message);
            }
        }
        #endregion Helpers

        #region Disposer

        /// <summary>
        /// Cancels this instance tasks attached to it.
        /// </summary>
        /// <returns>The number of cancellation requests.</returns>
        public int Cancel()
        {
            // The increment is atomic, so concurrent callers each receive a distinct count, and
            // the first caller receives 1.
            var flag = Interlocked.Increment(ref _executeFlag);
            // Only the first request actually signals the token. Later calls just raise the count.
            if (!_cancelSource.IsCancellationRequested)
                _cancelSource.Cancel();
            return flag;
        }

        /// <summary>
        /// Disposes the instance object activities.
        /// </summary>
        /// <filterpriority>2</filterpriority>
        public void Dispose()
        {
            // The store is closed synchronously here, so Dispose also covers the case where
            // CommenceAsync never ran.
            if (_sqliteRegistryService != null)
                _sqliteRegistryService.CloseStore();
            if (_writer != null)
            {
                // The writer is flushed before it is closed, so buffered lines reach the file.
                _writer.Flush();
                _writer.Close();
                _writer.Dispose();
                // The fields are set to null, so a second call to Dispose skips the writer and
                // stream blocks.
                _writer = null;
            }
            if (_writerStream != null)
            {
                // The writer has normally closed this stream already. Closing it again is
                // harmless, and the null check covers a stream left open when creating the writer
                // failed.
                _writerStream.Close();
                _writerStream.Dispose();
                _writerStream = null;
            }
        }
        #endregion Disposer
        #endregion Methods

        #region Record

        /// <summary>
        /// Holds one row of the registry store. The availability checks and the creation requests
        /// read the target URLs, the list id and the item type from it.
        /// </summary>
        private sealed class RecordEntity : ISQLiteEntityReadable
        {
            public int SourceIndex { get; set; }

            public int PackageIndex { get; set; }

            public string Source { get; set; }

            public string WebUrl { get; set; }

            public string WebServerRelativeUrl { get; set; }

            public Guid ListId { get; set; }

            public string TargetFolderUrl { get; set; }

            public string TargetItemUrl { get; set; }

            public Guid TargetItemId { get; set; }

            public string ItemType { get; set; }

            public string State { get; set; }

            /// <summary>
            /// Every string starts as empty, not null, so a field that is not read still formats
            /// and compares without a null reference.
            /// </summary>
            public RecordEntity()
            {
                SourceIndex = 0;
                PackageIndex = 0;
                Source = string.Empty;
                WebUrl = string.Empty;
                WebServerRelativeUrl = string.Empty;
                ListId = Guid.Empty;
                TargetFolderUrl = string.Empty;
                TargetItemUrl = string.Empty;
                TargetItemId = Guid.Empty;
                ItemType = string.Empty;
                State = string.Empty;
            }

            /// <summary>
            /// Columns are located by name through GetOrdinal, so the order of columns in the query
            /// result does not matter. A column name that is not in the result makes GetOrdinal
            /// throw.
            /// </summary>
            public void ReadEntity(DbDataReader reader)
            {
                SourceIndex = reader.GetInt32(reader.GetOrdinal(Strings.SourceIndexColumn));
                PackageIndex = reader.GetInt32(reader.GetOrdinal(Strings.PackageIndexColumn));
                Source = reader.GetString(reader.GetOrdinal(Strings.SourceColumn));
                WebUrl = reader.GetString(reader.GetOrdinal(Strings.WebUrlColumn));
                WebServerRelativeUrl = reader.GetString(reader.GetOrdinal(Strings.WebServerRelativeUrlColumn));
                // ListId is read as a Guid. It becomes the key for every log entry written about
                // this record.
                ListId = reader.GetGuid(reader.GetOrdinal(Strings.ListIdColumn));
                TargetFolderUrl = reader.GetString(reader.GetOrdinal(Strings.TargetFolderUrlColumn));
                TargetItemUrl = reader.GetString(reader.GetOrdinal(Strings.TargetItemUrlColumn));
                TargetItemId = reader.GetGuid(reader.GetOrdinal(Strings.TargetItemIdColumn));
                // ItemType is compared with Strings.FolderText in DismountAsync to choose between
                // the folder check and the item check.
                ItemType = reader.GetString(reader.GetOrdinal(Strings.ItemTypeColumn));
                State = reader.GetString(reader.GetOrdinal(Strings.StateColumn));
            }
        }

        #endregion Record
    }
}
