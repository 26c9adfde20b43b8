using System;
using System.IO;
using System.Security;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Threading;
using System.Xml.Serialization;

using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Stats
{
    /// <summary>
    /// Encapsulates the product statistics. 
    /// </summary>
    public class ProductStatisticsManager : IDisposable
    {
        /// <summary>
        /// A named semaphore with a count of 1. It serialises access to the statistics file across
        /// every process that opens the same name.
        /// </summary>
        private readonly Semaphore semaphore;
        private readonly string semaphoreName;

        /// <summary>
        /// One path shared by all instances. It is computed once, in the static constructor.
        /// </summary>
        private static readonly string statisticsFilePath;
        static ProductStatisticsManager()
        {
            statisticsFilePath = Path.Combine(Pelvera.DocKIT.Core.Product.CommonApplicationDataFolderPath, @"ProductStatistics.xml");
        }
        /// <summary>
        /// The name is built from Product.Id, so every instance of the same product opens one
        /// shared system semaphore.
        /// </summary>
        public ProductStatisticsManager()
        {
            // generates a semaphore name
            semaphoreName = Pelvera.DocKIT.Core.Product.Id + "_ProductStatisticsSemaphore";

            // this bool will be updated with true, if a new semaphore instance is created
            // otherwise it will update with false
            bool isCreatedNew = false;

            // required for sharing this semaphore across all sessions
            var semaphoreSecurity = new SemaphoreSecurity();
            // Grants the World SID full control, so processes in other sessions and under other
            // accounts can open the same semaphore.
            semaphoreSecurity.SetAccessRule(
                new SemaphoreAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null), SemaphoreRights.FullControl, AccessControlType.Allow));

            // creates a first semaphore instance and a semaphore with given name exists in the system
            semaphore = new Semaphore(1, 1, semaphoreName, out isCreatedNew, semaphoreSecurity);
            // Logs MAIN when this call created the semaphore and REMOTE when it was already open
            // elsewhere.
            LogService.Trace(() =>
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, EventCategory.AppOutput, "Semaphore Name:", new string[] { isCreatedNew ? "MAIN" : "REMOTE" }));
        }

        /// <summary>
        /// Loads the statitics from the disk    
        /// </summary>
        public bool Load()
        {
            // Errors are logged and turned into a false return, so callers must check the result.
            bool success = true;
            try
            {
                // The read happens inside the lock so it never sees a half-written file from
                // another process.
                semaphore.WaitOne();

                ProductStatistics productstatistics = null;

                //if stats file exists then deserialize
                if (File.Exists(statisticsFilePath))
                {
                    productstatistics = XmlSerializationManager<ProductStatistics>.DeserializeSecured(statisticsFilePath);
                }

                else
                {
                    // With no file, all counters load as zero.
                    productstatistics = new ProductStatistics();
                }

                // The license flag is read fresh each time, so a purchase made since the last load
                // takes effect here.
                hasSubscribedForUnlimitedUnits = Pelvera.DocKIT.Core.Product.UnlimitedUnitsPurchased;

                _FilesMigrated = productstatistics.TotalFiles;
                _FoldersMigrated = productstatistics.TotalFolders;
                _DataMigrated = productstatistics.TotalBytesTransferred;

                // With unlimited units, the allowed bytes are forced to 0. The consumed count is
                // still loaded from the file.
                if (hasSubscribedForUnlimitedUnits)
                {
                    _BytesAllowed = 0;
                    _BytesConsumed = productstatistics.TotalBytesConsumed;
                }
                else
                {
                    _BytesAllowed = productstatistics.TotalBytesAllowed;
                    _BytesConsumed = productstatistics.TotalBytesConsumed;
                }
            }
            catch (Exception ex)
            {
                success = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventCategory.AppOutput, "Product Statistics says: (Load)", new string[] { ex.Message });
            }
            finally
            {
                semaphore.Release();
            }
            return success;
        }

        /// <summary>
        /// Saves the statitics on to the disk    
        /// </summary>
        public bool Save()
        {
            bool success = true;
            try
            {
                // The snapshot is built before waiting, so the semaphore is held only while the
                // file is written.
                ProductStatistics productstatistics = new ProductStatistics();

                productstatistics.TotalBytesAllowed = _BytesAllowed;
                productstatistics.TotalBytesConsumed = _BytesConsumed;
                productstatistics.TotalBytesTransferred = _DataMigrated;
                productstatistics.TotalFiles = _FilesMigrated;
                productstatistics.TotalFolders = _FoldersMigrated;

                //convert the statistics commands list to xml file
                semaphore.WaitOne();

                XmlSerializationManager<ProductStatistics>.SerializeSecured(productstatistics, statisticsFilePath);
            }
            catch (Exception ex)
            {
                success = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventCategory.AppOutput, "Product Statistics says: (Save)", new string[] { ex.Message });
            }
            finally
            {
                semaphore.Release();
            }
            return success;
        }

        /// <summary>
        /// Gets the status that the trail user can proceed or not
        /// </summary>
        public bool CanProceed
        {
            get
            {
                //if the user has purchased unlimited units then return true
                if (hasSubscribedForUnlimitedUnits)
                {
                    return true;
                }

                // Each value is read atomically, because counters can change on other threads
                // while this runs.
                long allowedBytes = Interlocked.Read(ref _BytesAllowed);
                long consumedBytes = Interlocked.Read(ref _BytesConsumed);

                // The check is strict. For example, allowed 100 and consumed 100 gives false, so
                // no bytes may be used once the quota is reached.
                return (allowedBytes > consumedBytes);
            }
        }

        /// <summary>
        /// Gets the consumed bytes count.
        /// </summary>
        public long TotalBytesConsumed
        {
            get
            {
                return Interlocked.Read(ref _BytesConsumed);
            }
        }

        /// <summary>
        /// Gets the files processed count.
        /// </summary>
        public long TotalFiles
        {
            get
            {
                return Interlocked.Read(ref _FilesMigrated);
            }
        }

        /// <summary>
        /// Gets the folders processed count.
        /// </summary>
        public long TotalFolders
        {
            get
            {
                return Interlocked.Read(ref _FoldersMigrated);
            }
        }

        /// <summary>
        /// Updates the consumed bytes count & returns the updated value
        /// </summary>
        /// <param name="bytesCount"></param>
        public long UpdateBytesConsumed(long bytesCount)
        {
            // Adds to both the transferred total and the consumed total. Only the consumed total
            // is reset by UpdateBytesAllowed. Example: transferred 500 and consumed 500, then a
            // reset and 200 more bytes, gives transferred 700 and consumed 200.
            Interlocked.Add(ref _DataMigrated, bytesCount);
            return Interlocked.Add(ref _BytesConsumed, bytesCount);
        }

        /// <summary>
        /// Updates the processed files count & returns the updated value
        /// </summary>
        public long UpdateFileProcessed()
        {
            // An atomic increment, so parallel workers never lose a count.
            return Interlocked.Increment(ref _FilesMigrated);
        }

        /// <summary>
        /// Updates the process folder count & returns the updated value
        /// </summary>
        public long UpdateFolderProcessed()
        {
            return Interlocked.Increment(ref _FoldersMigrated);
        }


        /// <summary>
        /// Updates the allowed bytes count & returns the updated value
        /// </summary>
        public long UpdateBytesAllowed()
        {
            // Re-reads the license flag, which also updates the flag that CanProceed checks.
            hasSubscribedForUnlimitedUnits = Pelvera.DocKIT.Core.Product.UnlimitedUnitsPurchased;

            //if unlimited units is purchased, then just reset the allowed bytes and consumed bytes to 0 and return
            if (hasSubscribedForUnlimitedUnits)
            {
                Interlocked.Exchange(ref _BytesAllowed, 0);
                Interlocked.Exchange(ref _BytesConsumed, 0);

                //return -1 to display unlimited
                return -1;
            }

            //otherwise get the licensed units & updates the allowed bytes with that value
            long licensedUnits = Pelvera.DocKIT.Core.Product.LicensedUnitsInBytes;

            // Sets the quota to the licensed bytes and resets consumption to 0, so the full
            // allowance is available again.
            Interlocked.Exchange(ref _BytesAllowed, licensedUnits);
            Interlocked.Exchange(ref _BytesConsumed, 0);

            return licensedUnits;
        }

        /// <summary>
        ///Checks whether the Allowed Bytes are different from Licensed Units Bytes
        /// </summary>
        public bool IsAllowedBytesDifferentFromLicensedUnits()
        {
            //check if the allowed bytes are different from licensed value, this means someone tried to corrupt/tamper the DocKIT statistics file
            try
            {
                // Any mismatch in either direction returns true. If the license value cannot be
                // read, the error is logged and the method returns false.
                long licenseUnits = Pelvera.DocKIT.Core.Product.LicensedUnitsInBytes;

                if (licenseUnits != _BytesAllowed)
                {
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, EventCategory.AppOutput,
                        "Product Statistics says: (Check Statistics File)",
                        new string[] { string.Format("Statistics file tampered, setting back to licensed value. AllowedBytes in file: {0}, AllowedBytes from license: {1}", _BytesAllowed, licenseUnits) });
                    return true;
                }
                
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventCategory.AppOutput, "Product Statistics says: (Check Statistics File)", new string[] { ex.Message });
            }

            return false;
        }

        /// <summary>
        /// Close and Dispose release only this process's handle. The named semaphore lives on while
        /// other processes still hold it.
        /// </summary>
        public void Dispose()
        {
            if (semaphore != null)
            {
                semaphore.Close();
                semaphore.Dispose();
            }
        }

        #region Private Members

        /// <summary>
        /// Bytes consumed by the user
        /// </summary>
        private long _BytesConsumed;

        /// <summary>
        /// Allowed bytes for trail user
        /// </summary>
        private long _BytesAllowed;

        /// <summary>
        /// Bytes transferred till now
        /// </summary>
        private long _DataMigrated = 0;

        /// <summary>
        /// Files migrated till now
        /// </summary>
        private long _FilesMigrated = 0;

        /// <summary>
        /// Folders migrated till now
        /// </summary>
        private long _FoldersMigrated = 0;

        /// <summary>
        /// Defines whether the licensed user has subscribed to unlimited units or not.
        /// </summary>
        private volatile bool hasSubscribedForUnlimitedUnits = false;

        #endregion

        #region Utilities

        /// <summary>
        /// Exposes the file path so other code can find the same file without rebuilding it.
        /// </summary>
        public static string StatisticsFilePath
        {
            get
            {
                return statisticsFilePath;
            }
        }

        #endregion
    }
}
