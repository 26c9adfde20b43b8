/*
 * Checks, probes and deletes Azure Storage blob containers and queues tied to a project folder,
 * using the classic WindowsAzure.Storage client. Credentials come either from the caller or from
 * ProjectSettings read from an XML file under the project path. For each project subdirectory, its
 * last path segment is put into the Record.iip format with three different Record prefixes, which
 * gives two container names and one queue name. ClearBlobContainerAndQueuesAsync works
 * differently: it reads per-package XML records from numbered files and deletes the storage each
 * record names. Every public method catches exceptions, logs them and returns false.
 */
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Auth;
using Microsoft.WindowsAzure.Storage.Blob;
using Microsoft.WindowsAzure.Storage.Queue;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Azure
{
    public class DeleteBlobContainerQueues
    {
        /// <summary>
        /// Proves the key works by creating a throwaway container and deleting it again. True means
        /// both calls succeeded, and any failure, such as a rejected key or no network, is logged
        /// and gives false.
        /// </summary>
        public async static Task<bool> ValidateAzureStorageAccountAsync(string accountName, string accountKey)
        {
            bool flag;
            try
            {
                // The true argument makes the account use HTTPS endpoints.
                CloudBlobClient cloudBlobClientAsValidate = new CloudStorageAccount(new StorageCredentials(accountName, accountKey), true).CreateCloudBlobClient();
                string str = Record.iip();
                // The GUID is lowercased because container names must be lowercase, and a fresh
                // GUID on each call keeps the probe from reusing an existing container.
                object[] str1 = new object[] { Record.jfv(), Guid.NewGuid().ToString().ToLowerInvariant() };
                CloudBlobContainer cloudBlobContainer = cloudBlobClientAsValidate.GetContainerReference(string.Format(str, str1));
                await cloudBlobContainer.CreateIfNotExistsAsync();
                await cloudBlobContainer.DeleteIfExistsAsync();
                flag = true;
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Record.jfr(), exception.Message, new string[0]);
                flag = false;
            }
            return flag;
        }

        /// <summary>
        /// Returns true as soon as any of the three resources exists for any subdirectory. It
        /// returns false when the settings folder or file is missing, when there are no
        /// subdirectories, when nothing exists, or after a logged error.
        /// </summary>
        public async static Task<bool> CheckIfBlobContainerExistsAsync(string projectPath)
        {
            bool flag;
            try
            {
                CloudStorageAccount cloudStorageAccount = null;
                CloudBlobClient cloudBlobClient = null;
                // The paths are built by plain concatenation, so any separator has to come from
                // projectPath or from the Record suffix.
                if (Directory.Exists($"{projectPath}{Record.jfs()}") && File.Exists($"{projectPath}{Record.jft()}"))
                {
                    ProjectSettings projectSetting = await XmlSerializationManager<ProjectSettings>.DeserializeAsync($"{projectPath}{Record.jft()}");
                    cloudStorageAccount = new CloudStorageAccount(new StorageCredentials(projectSetting.AzureStorage.StorageName, projectSetting.AzureStorage.AccountKey), true);
                    cloudBlobClient = cloudStorageAccount.CreateCloudBlobClient();
                    string[] directories = Directory.GetDirectories($"{projectPath}{Record.jfu()}");
                    foreach (string directory in directories)
                    {
                        // Keeps the text after the last Record.hiu match; for example, a match at
                        // index 5 in an 8-character path gives Substring(6), which is the last 2
                        // characters. With no match, LastIndexOf returns -1 and the whole path is
                        // kept.
                        string str = directory.Substring(directory.LastIndexOf(Record.hiu()) + 1);
                        CloudBlobContainer cloudBlobContainer = cloudBlobClient.GetContainerReference(string.Format(Record.iip(), Record.jfv(), str));
                        CloudBlobContainer cloudBlobContainer1 = cloudBlobClient.GetContainerReference(string.Format(Record.iip(), Record.jfw(), str));
                        CloudQueue cloudQueue = cloudStorageAccount.CreateCloudQueueClient().GetQueueReference(string.Format(Record.iip(), Record.jfx(), str));
                        // The three existence checks run concurrently, and the result array
                        // follows the task order: first container, second container, then queue.
                        bool[] flagArray = await Task.WhenAll<bool>(new Task<bool>[] { cloudBlobContainer.ExistsAsync(), cloudBlobContainer1.ExistsAsync(), cloudQueue.ExistsAsync() }).ConfigureAwait(false);
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, Record.jgd(), Record.jge() + directory + Record.jgf(), new string[0]);
                        // Returning on the first hit means later directories are never checked.
                        if (flagArray.Any<bool>((bool value) => value))
                        {
                            flag = true;
                            return flag;
                        }
                    }
                }
                return false;
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Record.jgd(), Record.jgg(), new string[] { exception.Message });
            }
            flag = false;
            return flag;
        }

        /// <summary>
        /// Deletes both containers and the queue for every subdirectory, and returns true only if
        /// every DeleteIfExistsAsync call reported a deletion. A resource that was already absent
        /// reports false, so a partly present set makes the whole result false even though nothing
        /// failed.
        /// </summary>
        public async static Task<bool> CleanBlobContainerAndQueuesAsync(string projectPath)
        {
            bool flag;
            try
            {
                CloudStorageAccount cloudStorageAccount = null;
                CloudBlobClient cloudBlobClient = null;
                if (Directory.Exists(projectPath + Record.jfs()) && File.Exists(projectPath + Record.jft()))
                {
                    ProjectSettings projectSetting = await XmlSerializationManager<ProjectSettings>.DeserializeAsync(projectPath + Record.jft());
                    cloudStorageAccount = new CloudStorageAccount(new StorageCredentials(projectSetting.AzureStorage.StorageName, projectSetting.AzureStorage.AccountKey), true);
                    cloudBlobClient = cloudStorageAccount.CreateCloudBlobClient();
                    string[] directories = Directory.GetDirectories(projectPath + Record.jfu());
                    // Collects every per-resource result across all directories for the final All
                    // check.
                    List<bool> flags = new List<bool>();
                    string[] strArrays = directories;
                    for (int i = 0; i < strArrays.Length; i++)
                    {
                        string str = strArrays[i];
                        string str1 = str.Substring(str.LastIndexOf(Record.hiu()) + 1);
                        CloudBlobContainer cloudBlobContainer = cloudBlobClient.GetContainerReference(string.Format(Record.iip(), Record.jfv(), str1));
                        CloudBlobContainer cloudBlobContainer1 = cloudBlobClient.GetContainerReference(string.Format(Record.iip(), Record.jfw(), str1));
                        CloudQueue cloudQueue = cloudStorageAccount.CreateCloudQueueClient().GetQueueReference(string.Format(Record.iip(), Record.jfx(), str1));
                        // Indexes 0, 1 and 2 of flagArray match the two containers and the queue,
                        // in the order the log line below relies on.
                        bool[] flagArray = await Task.WhenAll<bool>(new Task<bool>[] { cloudBlobContainer.DeleteIfExistsAsync(), cloudBlobContainer1.DeleteIfExistsAsync(), cloudQueue.DeleteIfExistsAsync() }).ConfigureAwait(false);
                        flags.AddRange(flagArray);
                        // Logs one message per directory, with a separate part for each resource's
                        // deletion result.
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, Record.jfy(), (Record.jfz() + str + Record.jga()) + flagArray[0].ToString() + Record.hyy(), new string[] { Record.jgb() + str + Record.jga() + flagArray[1].ToString() + Record.hyy(), Record.jgc() + str + Record.jga() + flagArray[2].ToString() + Record.hyy() });
                    }
                    // With no subdirectories the list is empty, All returns true, and the method
                    // reports success without deleting anything.
                    if (flags.All<bool>((bool value) => value))
                    {
                        flag = true;
                        return flag;
                    }
                }
                return false;
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Record.jfy(), exception.Message, new string[0]);
            }
            flag = false;
            return flag;
        }

        /// <summary>
        /// Walks files 1, 2, 3 and so on, named by the Record.hwo format inside logPath, and
        /// deletes the containers and queue each file names. The walk stops at the first missing
        /// number or at a file that deserializes to null. It runs on the thread pool, and errors
        /// are only logged, so an awaiting caller never sees a failure.
        /// </summary>
        private static Task DeleteLoggedPackageStorageAsync(string logPath, CloudBlobClient blobClient, CloudStorageAccount StorageAccount)
        {
            return Task.Run(async () =>
            {
                try
                {
                    int num = 1;
                    string fileName = string.Format(Record.hwo(), num);
                    string str = Path.Combine(logPath, fileName);
                    CloudQueueClient cloudQueueClient = StorageAccount.CreateCloudQueueClient();
                    while (File.Exists(str))
                    {
                        CMPackageCloudStorageInformation cloudStorageInformation = await XmlSerializationManager<CMPackageCloudStorageInformation>.DeserializeAsync(str);
                        if (cloudStorageInformation != null)
                        {
                            CloudBlobContainer containerReference = blobClient.GetContainerReference(cloudStorageInformation.SourceContainerName);
                            CloudBlobContainer cloudBlobContainer = blobClient.GetContainerReference(cloudStorageInformation.ManifestContainerName);
                            CloudQueue cloudQueue = cloudQueueClient.GetQueueReference(cloudStorageInformation.ReportQueueName);
                            // The per-resource results are ignored; only an exception ends the
                            // walk early.
                            await Task.WhenAll<bool>(new Task<bool>[] { containerReference.DeleteIfExistsAsync(), cloudBlobContainer.DeleteIfExistsAsync(), cloudQueue.DeleteIfExistsAsync() });
                            // The counter advances only after a record is handled, so a gap ends
                            // the walk: with files 1, 2 and 4, file 4 is never read.
                            num = num + 1;
                            fileName = string.Format(Record.hwo(), num);
                            str = Path.Combine(logPath, fileName);
                        }
                        else
                        {
                            break;
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Record.hwp(), Record.hwq(), new string[] { exception.Message });
                }
            });
        }

        /// <summary>
        /// Finds the project settings first in the parent of timeStampFolder, then in the folder
        /// itself, and takes whichever folder holds them as the root for locating package logs.
        /// </summary>
        public async static Task<bool> ClearBlobContainerAndQueuesAsync(string timeStampFolder)
        {
            bool flag;
            try
            {
                string str1 = string.Empty;
                string str2 = string.Empty;
                string str3 = string.Empty;
                string str4 = string.Empty;
                string str5 = timeStampFolder;
                DirectoryInfo directoryInfo = new DirectoryInfo(str5);
                // For a drive root, Parent is null, so this line throws, and the catch returns
                // false.
                str2 = directoryInfo.Parent.FullName;
                str1 = Path.Combine(str2, Record.jfo(), Record.jfp());
                if (!File.Exists(str1))
                {
                    // Fallback: timeStampFolder itself is treated as the project root.
                    str1 = Path.Combine(str5, Record.jfo(), Record.jfp());
                    str3 = str5;
                    str4 = Path.Combine(str5, Record.jfq());
                }
                else
                {
                    str4 = Path.Combine(str2, Record.jfq());
                    str3 = str2;
                }
                // If neither location has the settings file, this returns false without logging.
                if (!File.Exists(str1))
                {
                    return false;
                }
                ProjectSettings projectSetting = XmlSerializationManager<ProjectSettings>.Deserialize(str1);
                // With the free-storage option on, this reports success and deletes nothing.
                if (projectSetting.AzureStorage.UseFreeAzureStorage)
                {
                    flag = true;
                    return flag;
                }
                else
                {
                    CloudStorageAccount cloudStorageAccount = new CloudStorageAccount(new StorageCredentials(projectSetting.AzureStorage.StorageName, projectSetting.AzureStorage.AccountKey), true);
                    CloudBlobClient cloudBlobClient = cloudStorageAccount.CreateCloudBlobClient();
                    // && binds tighter than ||, so the condition is OfflineCleanUp, or OneDrive
                    // together with MultipleUsers.
                    if ((projectSetting.MigrationJobType == JobType.OfflineCleanUp) || projectSetting.MigrationJobType == JobType.OneDrive && projectSetting.MigrationJobUserType == JobUserType.MultipleUsers)
                    {
                        // Only the root's own package-log folder is processed, and a missing
                        // folder still counts as success.
                        if (Directory.Exists(str4))
                        {
                            await DeleteBlobContainerQueues.DeleteLoggedPackageStorageAsync(str4, cloudBlobClient, cloudStorageAccount);
                        }
                        flag = true;
                        return flag;
                    }
                    else
                    {
                        // In the other job types, each subfolder of the root has its own
                        // package-log folder, and these are processed one after another.
                        str4 = string.Empty;
                        DirectoryInfo directoryInfo1 = new DirectoryInfo(str3);
                        foreach (DirectoryInfo directoryInfo2 in directoryInfo1.EnumerateDirectories())
                        {
                            // Skips the log and settings folders themselves; string.Equals
                            // compares ordinally and is case-sensitive.
                            if ((string.Equals(directoryInfo2.Name, Record.jfq()) ? true : string.Equals(directoryInfo2.Name, Record.jfo())))
                            {
                                continue;
                            }
                            str4 = Path.Combine(directoryInfo2.FullName, Record.jfq());
                            if (!Directory.Exists(str4))
                            {
                                continue;
                            }
                            await DeleteBlobContainerQueues.DeleteLoggedPackageStorageAsync(str4, cloudBlobClient, cloudStorageAccount);
                        }
                        // Returns true whatever the individual deletions did, because the helper
                        // logs its own errors and does not rethrow.
                        flag = true;
                        return flag;
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Record.jfr(), exception.Message, new string[0]);
            }
            flag = false;
            return flag;
        }
    }
}
