/*
 * Hands one traversed file-system entry to the cloud container's upload pipeline. Each call first
 * checks the record keeper's CanProceed flag and returns early once the run has been stopped. A
 * file becomes an upload item carrying a Scheduled progress report, and that item is offered to
 * the client's file uploader. When the uploader accepts it, the client's byte total grows and the
 * report is published; when it refuses, a warning is logged. A directory instead moves the
 * container's targetLocation one level down, so later calls on this container resolve against that
 * subdirectory.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using CMPackageCloudStorageResources = Pelvera.DocKIT.Core.Resources;

namespace Pelvera.DocKIT.Core.Azure
{
    public partial class CMPackageCloudStorageClient : ICancellable, IDisposable, Pelvera.DocKIT.Core.Azure.Validation.IValidator
    {
        public sealed partial class CMPackageCloudBlobContainer
        {
            private async Task UploadDirectoriesAsync(FileSystemInfoCache info, string relativeAddress)
            {
                // The name is copied to a local so the deferred trace lambda below captures a
                // plain string.
                string nameLiteral = info.Name;
                // Cancellation is checked before any work, so a stopped run neither schedules an
                // upload nor changes targetLocation.
                if (!this._client._recordKeeper.CanProceed)
                {
                    _ = LogService.Trace(() => $"Cloud Uploader is stopping the process via user initiative");
                    return;
                }

                _ = LogService.Trace(() => $"Cloud Uploader received a new item with name: {nameLiteral} to handle.");
                if (!info.IsDirectory)
                {
                    //If the entry is not a directory server would simply return and ignore its contents therefore directly create file
                    //Azure will internally create virtual directory which will allow `list blob(s)` to return blob as well as virtual path which would be removed
                    //in the later section

                    var file = info;

                    // The report starts at 0 percent in the Scheduled state, and this one instance
                    // is both carried inside the upload item and passed to the progress reporter
                    // below.
                    var progressRecord = new CMPackageCloudUploadProgressReport
                    {
                        SourceIndex = -1,
                        ProjectName = Core.Product.ProjectName,
                        ContainerIndex = this._client._recordKeeper.StorageInformation.JobIndex,
                        Path = file.FullName,
                        BlobName = file.Name,
                        ObjectType = FileSystemObjectType.File,
                        TargetPath = string.Empty,
                        PercentageCompleted = 0,
                        UploadState = CMPackageCloudUploadState.Scheduled,
                        UploadFileType = CMPackageUploadFileType.Manifest,
                    };

                    // The boolean result decides between counting the item and logging a warning;
                    // neither branch stops the run.
                    var scheduled = await _client._fileUploader.SendAsync(new CMPackageFileUploadItem
                    {
                        SourceIndex = -1,
                        SourceFilePath = file.FullName,
                        Size = file.Length,
                        ProgressReport = progressRecord
                    });

                    if (scheduled)
                    {
                        // Bytes are counted when the upload is scheduled, not when it finishes; a
                        // 4,096-byte file adds 4,096 here at once.
                        _client.totalBytesUploaded += file.Length;
                        _client._recordKeeper.ProgressReporter.Report(progressRecord);
                        _ = LogService.Trace(() => $"Cloud Uploader scheduled uploading for file {file.FullName} ");
                    }
                    else
                    {
                        // A refused item is logged with the object-exists status text, and nothing
                        // is added to the byte total.
                        LogService.ActiveLogWriter.WriteWarning(_client._recordKeeper.CorrelationID, nameof(UploadDirectoriesAsync), "{0}: {1}", file.FullName, CMPackageCloudStorageResources.StatusObjectExists);
                    }
                }
                else
                {
                    var directory = info;
                    // targetLocation is replaced and never restored, so every later call nests
                    // under it; directories a then b leave the reference at a/b.
                    this.targetLocation = this.targetLocation.GetDirectoryReference(directory.Name);
                    _ = LogService.Trace(() => $"Cloud Uploader will upload empty virtual directory {this.targetLocation.StorageUri.PrimaryUri.LocalPath}");
                }
            }
        }
    }
}
