/*
 * Turns one traversed source entry into a manifest record and hands it to the package generator.
 * The destination path is built from the job entity's target path plus the relative address, and
 * cancellation is checked before anything is validated or sent. While the generator is processing,
 * a positive validation result records a hotspot and swaps in the generator returned by the record
 * keeper, cancelling the run if that generator is faulted. A folder named Lists at the target
 * list's own URL is renamed to Lists_Special before the record is built. Each accepted record
 * raises the client's item count.
 */
using System;
using System.Diagnostics;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    public partial class CMPackageCloudStorageClient
    {
        public sealed partial class FileSystemSourceHandler : MigrationSourceHandler
        {
            private async Task ProcessDirectory(FileSystemInfoCache sourceInfo, string relativeAddress)
            {
                var nameLiteral = sourceInfo.NameLiteral;

                // Trimming happens before the relative part is appended, and an empty or
                // whitespace relativeAddress leaves the trimmed target path as the whole
                // destination.
                var destinationFolderPath = this.entity.TargetPath.Trim();
                if (!string.IsNullOrWhiteSpace(relativeAddress))
                {
                    destinationFolderPath += string.Format(Resources.DestinationPathRelativeFormat, relativeAddress);
                }

                // Once the record keeper reports that the run cannot go on, the entry is neither
                // validated, traced nor sent.
                if (!_client._recordKeeper.CanProceed)
                {
                    _ = LogService.Trace(() => $"Package Generator is stopping the process via user initiative");
                    return;
                }

                _ = LogService.Trace(() => $" Traversal got item: {nameLiteral} - {sourceInfo.FullName}");
                long fileSize = sourceInfo.Length;

                // Because of the && order, ValidationService runs only while the generator is in
                // the Processing state; any other state skips validation and hotspot handling
                // entirely.
                if (_client.generator.State == CMPackageCloudStorageClient.CMPackageGeneratorState.Processing && await _client._recordKeeper.ValidationService(_client.generator, sourceInfo))
                {
                    LogService.ActiveLogWriter.WriteLine(_client._recordKeeper.CorrelationID, nameof(ProcessDirectory), nameof(ProcessDirectory), "REPL=REPL", sourceInfo.FullName);
                    await _client._recordKeeper.NotifyAudit(_client.generator, false);
                    await _client._recordKeeper.CreateHotspotAsync(nameof(ProcessDirectory), sourceInfo.FullName);
                    // The generator is replaced by the one the record keeper returns, so both the
                    // state check below and the later SendAsync use the new instance.
                    _client.generator = await _client._recordKeeper.AddOrUpdateHotSpotAsync().ConfigureAwait(false);
                    // A faulted replacement cancels the whole run through the record keeper, and
                    // this entry is never sent.
                    if (_client.generator.State == CMPackageGeneratorState.Faulted)
                    {
                        LogService.ActiveLogWriter.WriteError(_client._recordKeeper.ConsoleCancellationTokenSource, nameof(ProcessDirectory), nameof(ProcessDirectory), "Validation failed {0} - Rule: {1}", Environment.NewLine);
                        _client._recordKeeper.Cancel();
                        return;
                    }
                }

                var d = _client._recordKeeper.GetMetadataRow(sourceInfo, this.entity.SourcePath);

                // Only directories whose new name is Lists, in any letter case, go through the URL
                // check; files with that name skip it.
                if (sourceInfo.IsDirectory && string.Equals(nameLiteral.NewName, "Lists", StringComparison.InvariantCultureIgnoreCase))
                {
                    _ = LogService.Trace(() => $"PackageGenerator enumerated folder in /Lists/.. path, validation will be performed");
                    // The destination path must parse as a URI here, because the Uri constructor
                    // throws on a string it cannot parse.
                    var urlTester = new Uri(destinationFolderPath);

                    // Only the local path is compared, case-insensitively; for example, a
                    // destination local path of /sites/a/Lists matches a ServerRelativeUrl of
                    // /SITES/A/lists and triggers the rename.
                    if (string.Equals(urlTester.LocalPath, targetListCache.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // The new name is set before the record is built, so the manifest record
                        // carries Lists_Special.
                        nameLiteral.NewName = "Lists_Special";
                        LogService.ActiveLogWriter.WriteWarning(_client._recordKeeper.ConsoleCancellationTokenSource, nameof(ProcessDirectory), nameof(ProcessDirectory), "URL: {0} is not supported in {1} will be corrected to {1} here", urlTester.LocalPath, targetListCache.ServerRelativeUrl, destinationFolderPath);
                    }
                }

                // Each record gets a fresh GUID string as its id, so sending the same entry twice
                // gives two ids; the size is stored on both the source item and the record.
                var manifestRecord = new CMPackageCloudUploadManifestRecord
                {
                    ManifestedItemId = Guid.NewGuid().ToString(),
                    SourceIndex = this.entity.SourceIndex,
                    SourcePath = this.entity.SourcePath,
                    SourceNameLiteral = nameLiteral,
                    IsDirectory = sourceInfo.IsDirectory,
                    DestinationFolderPath = destinationFolderPath,
                    DestinationListCache = targetListCache,
                    MetadataRow = d,
                    MetadataMappedColumns = _client._recordKeeper._mappingColumns,
                    SourceItem = new SourceItemInfo(sourceInfo) { Size = fileSize },
                    Size = fileSize,
                    InitiatorType = CMPackageInitiatorType.PackageGenerator
                };

                // The record goes to whichever generator is current after the validation step;
                // only accepted records raise itemsCount, and a refusal logs the object-exists
                // warning without stopping the run.
                bool sent = await _client.generator.SendAsync(manifestRecord).ConfigureAwait(false);
                if (sent)
                {
                    _client.itemsCount += 1;
                    _ = LogService.Trace(() => $"PackageGenerator added item to CM Upload Record");
                }
                else
                {
                    LogService.ActiveLogWriter.WriteWarning(_client._recordKeeper.ConsoleCancellationTokenSource, nameof(ProcessDirectory), nameof(ProcessDirectory), sourceInfo.FullName, Resources.StatusObjectExists);
                }
            }
        }
    }
}
