/*
 * Counts the work in the batch file before anything is uploaded. PrepareAsync needs the product
 * statistics to load. It then reads the OneDrive user list from the project's user settings file
 * and, at the same time, walks every source path in the batch file. The walk adds files, folders
 * and bytes to the shared global statistics report through UpdateTraversalStatistics.
 * FilterEntitiesAsync reads the batch file again to count the entries whose target lies under one
 * personal site. The nested FolderTraverser does the walking and stops as soon as the pool is
 * cancelled or the product statistics refuse to go on.
 */
using System;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;
using System.IO;

namespace Pelvera.DocKIT.Core.Azure
{
    public sealed partial class CMPackageCloudStorageClientPool : ICancellable, IDisposable
    {
        public async Task<bool> PrepareAsync()
        {
            // A failed load ends preparation before any user or entity is read, and ExecuteAsync
            // then marks the run Faulted.
            if (!m_ProductStatistics.Load())
            {
                LogService.ActiveLogWriter.WriteError(
                    m_CorrelationID, Strings.HelperClassName,
                    Strings.ColumnInfoLoadMethod,
                    Strings.ColumnInfoLoadFailed);
                return false;
            }

            // The two loads run together on separate state: users go into m_OneDriveUsers and
            // counts into m_GlobalStatistics. Each catches and logs its own errors, so true is
            // returned even when the user settings file is missing. That case shows only as a
            // Faulted execution result.
            await Task.WhenAll(LoadEntitiesAsync(),
                LoadOneDriveUsersAsync()).ConfigureAwait(false);

            return true;
        }

        private async Task LoadOneDriveUsersAsync()
        {
            try
            {
                if (File.Exists(Project.OneDriveUserSettingsFile))
                {
                    //Load the settings
                    OneDriveUserSettings userSettings = await OneDriveUserSettings.LoadAsync(
                        Project.OneDriveUserSettingsFile);
                    // If loading yields no settings object, the list keeps its earlier contents,
                    // which start empty, and the warning below is then logged.
                    if (userSettings != null)
                        m_OneDriveUsers = userSettings.UserDetails;

                    if (m_OneDriveUsers.Count == 0)
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Strings.CMPackageCloudMigratorClassName,
                            Strings.UsersLoadMethodName, Strings.UserSettingsFileContainingNoEntries,
                            Project.OneDriveUserSettingsFile);
                }
                else
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.CMPackageCloudMigratorClassName,
                        Strings.UsersLoadMethodName, Strings.UserSettingsFileDoesNotExistsAtLocation,
                        Project.OneDriveUserSettingsFile);
                    // The user list stays empty here, so the user loops in ExecuteAsync and
                    // ValidateAsync have nothing to process.
                    UpdateExecutionResult(ExecutionResult.Faulted);
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodLoadUsers, ex.Message);
            }
        }

        private async Task LoadEntitiesAsync()
        {
            try
            {
                // The report is sent before the walk, after each entity and once more at the end,
                // so the displayed counts grow while the batch file is read.
                UniversalStatisticsReporter.Report(m_GlobalStatistics);

                BatchFile batchFile = new BatchFile(Project.BatchFile);

                if (batchFile.BeginReading())
                {
                    // Cancellation is checked before each entity. A cancelled run just leaves the
                    // loop, so EndReading below still runs.
                    while (CanProceed && batchFile.FetchNextEntity())
                    {
                        CMPackageCloudImportEntity entity = batchFile.CurrentEntity;
                        // Each entity has its own try, so a traversal that throws is logged with
                        // its source and target paths and the next entity is still read.
                        try
                        {
                            FolderTraverser traverser = new FolderTraverser(this, entity.SourcePath, UpdateTraversalStatistics);
                            await traverser.TraverseAsync(Project.FolderOptions.TraversalOption,
                                Project.FolderOptions.CreateTopLevelFolder).ConfigureAwait(false);

                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(m_CorrelationID,
                                Strings.CMPackageCloudStorageClientPoolClassName,
                                Strings.CMPackageCloudStorageClientPoolMethodLoadEntities,
                                entity.SourcePath, entity.TargetPath, ex.Message);
                        }
                        finally
                        {
                            UniversalStatisticsReporter.Report(m_GlobalStatistics);
                        }
                    }

                    batchFile.EndReading();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID,
                    Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodLoadEntities,
                    ex.Message);
            }
            finally
            {
                UniversalStatisticsReporter.Report(m_GlobalStatistics);
            }
        }

        /// <summary>
        /// Opens a fresh reader on the batch file and counts entries whose TargetPath starts with
        /// personalSiteUrl, ignoring case. Example: of three entries, two begin with the site URL
        /// in some letter case, so the result is 2. The result is 0 when the file fails to prepare
        /// or cannot be read, and -1 when an exception is thrown. Callers treat 0 and -1 the same
        /// and skip the user. Cancellation is not checked here.
        /// </summary>
        private async Task<int> FilterEntitiesAsync(string personalSiteUrl)
        {
            int entitiesFiltered = 0;
            BatchFile batchFile = new BatchFile(Project.BatchFile);

            try
            {
                bool retValue = await batchFile.PrepareAsync();

                if (retValue == true)
                {
                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(m_CorrelationID,
                        Strings.CMPackageCloudStorageClientPoolClassName,
                        Strings.CMPackageCloudStorageClientPoolMethodFilterEntities,
                        Strings.BatchFileRecordCountChecking, batchFile.RecordCount.ToString());
                    });

                    if (batchFile.BeginReading())
                    {
                        while (batchFile.FetchNextEntity())
                        {
                            // This is a plain text prefix test on the full target path, compared
                            // without regard to culture or case.
                            if (batchFile.CurrentEntity.TargetPath.StartsWith(personalSiteUrl, StringComparison.InvariantCultureIgnoreCase))
                            {
                                entitiesFiltered++;
                            }
                        }

                        batchFile.EndReading();
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                        Strings.CMPackageCloudStorageClientPoolMethodFilterEntities,
                        Strings.CMPackageCloudStorageClientPoolCannotReadMessage,
                        batchFile.ValidationMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                entitiesFiltered = -1;
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodFilterEntities,
                    Strings.CMPackageCloudStorageClientPoolCannotReadMessage,
                    Project.BatchFile, ex.Message);
            }

            return entitiesFiltered;
        }

        /// <summary>
        /// FolderTraverser callback. A file adds one to the file count and its length to the total
        /// size, with no report. A folder adds one to the folder count and is reported at once, so
        /// progress updates follow folders rather than single files. A null entry is ignored.
        /// </summary>
        private void UpdateTraversalStatistics(FileSystemInfoCache sourceInfo, string relativeAddress)
        {
            if (sourceInfo != null)
            {
                if (!sourceInfo.IsDirectory)
                {
                    m_GlobalStatistics._totalFiles++;
                    m_GlobalStatistics._totalSize += sourceInfo.Length;
                    return;
                }

                m_GlobalStatistics._totalFolders++;
                UniversalStatisticsReporter.Report(m_GlobalStatistics);
            }
        }

        /// <summary>
        /// Walks one source path for the pool and hands each accepted file and folder to the
        /// callback together with its relative address. It keeps no counters itself; all results go
        /// through the callback.
        /// </summary>
        private sealed class FolderTraverser
        {
            private readonly string m_Path;
            private readonly Action<FileSystemInfoCache, string> m_Traversor;
            private readonly CMPackageCloudStorageClientPool m_StorageClientPool;

            public FolderTraverser(CMPackageCloudStorageClientPool storageClientPool, string path, Action<FileSystemInfoCache, string> traversor)
            {
                m_StorageClientPool = storageClientPool;
                m_Path = path;
                m_Traversor = traversor;
            }

            private bool CanProceed
            {
                // False when the pool is cancelled or when the product statistics refuse to
                // continue. TraverseAsync checks the second condition alone to tell the two causes
                // apart.
                get { return m_StorageClientPool.CanProceed && m_StorageClientPool.m_ProductStatistics.CanProceed; }
            }

            public async Task TraverseAsync(FolderTraversalOption traversalOption, bool useCallbackForTopFolder)
            {
                try
                {
                    // If the product statistics still allow work, the stop came from cancellation
                    // and is only logged. Otherwise the evaluation limit was reached and the
                    // pool's result is raised to EvalLimitReached.
                    if (!CanProceed)
                    {
                        if (m_StorageClientPool.m_ProductStatistics.CanProceed)
                        {
                            LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                                Strings.FolderTraverserMethodTraverse, m_Path, Strings.TraversalCancelled);
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                                Strings.FolderTraverserMethodTraverse, m_Path, Strings.EvalLimitReachedMessage);
                            m_StorageClientPool.UpdateExecutionResult(ExecutionResult.EvalLimitReached);
                        }
                        return;
                    }

                    // A missing source path only produces a warning. The batch loop in
                    // LoadEntitiesAsync then moves on to its next entity.
                    if (!FileSystemHelper.Exists(m_Path))
                    {
                        LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                            Strings.FolderTraverserMethodTraverse, m_Path, Strings.SourcePathNotFound);
                        return;
                    }

                    FileSystemInfoCache sourceInfo = new FileSystemInfoCache(m_Path, FileAttributes.Normal);
                    // A source path that names a single file goes to the callback with an empty
                    // relative address, unless it is a system file.
                    if (!sourceInfo.IsDirectory)
                    {
                        if (FileSystemHelper.IsSystemFile(sourceInfo))
                        {
                            LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                                Strings.FolderTraverserMethodTraverse, Strings.SystemFileSkipped, m_Path);
                            return;
                        }

                        m_Traversor(sourceInfo, string.Empty);
                        return;
                    }

                    if (FileSystemHelper.IsSystemDirectory(new DirectoryInfo(m_Path)))
                    {
                        LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                            Strings.FolderTraverserMethodTraverse, Strings.SystemFolderSkipped, m_Path);
                        return;
                    }

                    // useCallbackForTopFolder decides only whether the source folder itself
                    // reaches the callback. Its contents are walked the same way either way.
                    await TraverseFolderAsync(m_Path, string.Empty, useCallbackForTopFolder, traversalOption);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                        Strings.FolderTraverserMethodTraverse, m_Path, ex.Message);
                }
            }

            /// <summary>
            /// Recursive step. It may report the folder itself, then its files and its subfolders,
            /// depending on the option, and each subfolder gets the relative address built here as
            /// its parent address. FilesOnly enters subfolders without reporting them, so only
            /// files reach the callback. FoldersOnly reports no files. TopLevelFilesOnly reports
            /// this folder's files and enters no subfolder. None can report only the folder itself.
            /// Each call catches its own errors, so a failing subfolder is logged and its siblings
            /// are still walked.
            /// </summary>
            private async Task TraverseFolderAsync(string sourcePath, string parentDirectoryRelativeAddress, bool traverseTopFolder, FolderTraversalOption traversalOption)
            {
                try
                {
                    if (!CanProceed)
                        return;

                    FileSystemInfoCache folderInfo = new FileSystemInfoCache(sourcePath, FileAttributes.Normal);
                    string folderName = folderInfo.Name;

                    if (traverseTopFolder)
                        m_Traversor(folderInfo, parentDirectoryRelativeAddress);

                    if (traversalOption == FolderTraversalOption.None)
                        return;

                    // At the root the parent address is empty, so no separator is put before the
                    // first folder name.
                    string separator = parentDirectoryRelativeAddress.Length == 0 ? string.Empty : Strings.PathSeparator;
                    string format = traverseTopFolder && (traversalOption == FolderTraversalOption.All || traversalOption == FolderTraversalOption.FoldersOnly)
                        ? Strings.RelativeAddressWithTopFolderFormat
                        : Strings.RelativeAddressFormat;
                    string relativeAddress = string.Format(format, parentDirectoryRelativeAddress, separator, folderName);

                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, Strings.FolderTraverserClassName,
                            Strings.FolderTraverserMethodTraverseFolder, relativeAddress);
                    });

                    // Checked again after the trace so that a stop requested meanwhile takes
                    // effect before enumeration starts.
                    if (!CanProceed)
                        return;

                    if (traversalOption == FolderTraversalOption.All || traversalOption == FolderTraversalOption.FilesOnly
                        || traversalOption == FolderTraversalOption.TopLevelFilesOnly)
                    {
                        foreach (FileSystemInfoCache fileInfo in CMPackageCloudStorageClient.NativeDirectoryHelper.EnumerateFiles(sourcePath, Strings.AllFilesSearchPattern))
                        {
                            // Checked for every entry so that a long folder listing stops promptly
                            // on cancellation or when the limit is reached.
                            if (!CanProceed)
                                return;

                            if (FileSystemHelper.IsSystemFile(fileInfo))
                            {
                                LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                                    Strings.FolderTraverserMethodTraverseFolder, Strings.SystemFileSkipped, fileInfo.FullName);
                            }
                            else
                            {
                                m_Traversor(fileInfo, relativeAddress);
                            }
                        }
                    }

                    if (traversalOption == FolderTraversalOption.TopLevelFilesOnly)
                        return;

                    foreach (FileSystemInfoCache subFolder in CMPackageCloudStorageClient.NativeDirectoryHelper.EnumerateDirectories(sourcePath, Strings.AllFilesSearchPattern))
                    {
                        if (!CanProceed)
                            return;

                        // Subfolders are screened with the same system-entry test as files. A
                        // skipped one is logged and nothing beneath it is walked.
                        if (FileSystemHelper.IsSystemFile(subFolder))
                        {
                            LogService.ActiveLogWriter.WriteWarning(m_StorageClientPool.m_CorrelationID, Strings.FolderTraverserClassName,
                                Strings.FolderTraverserMethodTraverse, Strings.SystemFolderSkipped, subFolder.FullName);
                            continue;
                        }

                        // The option is passed down unchanged. Subfolders report themselves in
                        // every mode except FilesOnly.
                        await TraverseFolderAsync(subFolder.FullName, relativeAddress,
                            traversalOption != FolderTraversalOption.FilesOnly, traversalOption);
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.FolderTraverserClassName,
                        Strings.FolderTraverserMethodTraverseFolder, sourcePath, parentDirectoryRelativeAddress, ex.Message);
                }
            }
        }
    }
}
