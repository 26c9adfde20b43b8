/*
 * Holds one package job's cloud storage settings (SAS URIs and names for two containers and a
 * queue, plus an encryption key) and a record of failed object ids for each submission. It saves
 * and loads itself as XML under a subfolder named by formatting JobIndex with ata.idi(). Each
 * SetJobId call starts a new submission by incrementing JobSubmissionCount. AddFailedObject files
 * failures under the MigrationJob for the given job id, creating that record with the current
 * count as its Index. IsDispatchComplete uses these records to decide whether another submission
 * is needed, and FailedObjectsCount reports failures for the latest submission.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public class CMPackageCloudStorageInformation
    {

        private static string FileName = Pelvera.DocKIT.UX.View.ata.lyj();

        public CMPackageCloudStorageInformation()
        {
            // The list is created here so that AddFailedObject and the lookups work on a fresh
            // instance and on one built by XmlSerializer.
            JobSubmissionHistory = new List<MigrationJob>();
        }

        public CMPackageCloudStorageInformation(int index)
            : this()
        {
            JobIndex = index;
            // JobID stays Guid.Empty until SetJobId assigns a real id.
            JobID = Guid.Empty;
        }

        public Task SaveAsync(string path)
        {
            // Uses the same folder scheme as AzureImportLog, so both files for one index sit in
            // the same subfolder.
            var p = Path.Combine(path, string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)JobIndex));
            var n = Path.Combine(p, FileName);

            if (!Directory.Exists(p))
            {
                Directory.CreateDirectory(p);
            }

            return XmlSerializationManager<CMPackageCloudStorageInformation>.SerializeAsync(this, n);
        }

        public static Task<CMPackageCloudStorageInformation> LoadAsync(string path, int index)
        {
            var vectorFilePath = Path.Combine(Path.Combine(path, string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)index)), FileName);
            if (File.Exists(vectorFilePath))
            {
                return XmlSerializationManager<CMPackageCloudStorageInformation>.DeserializeAsync(vectorFilePath);
            }
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.lyk(), Pelvera.DocKIT.UX.View.ata.ixu() , Pelvera.DocKIT.UX.View.ata.lyq(), path, index.ToString(), vectorFilePath);
            // A missing file is logged and yields null, not an exception.
            return Task.FromResult<CMPackageCloudStorageInformation>(null);
        }

        public Guid JobID { get; set; }

        public int JobIndex { get; set; }

        public int JobSubmissionCount { get; set; }

        public String SourceContainerSASUri { get; set; }

        public String ManifestContainerSASUri { get; set; }

        public String ReportQueueSASUri { get; set; }

        /// <summary>
        /// XmlSerializer writes a byte array as base64 text.
        /// </summary>
        public Byte[] EncryptionKey { get; set; }

        public String SourceContainerName { get; set; }

        public String ManifestContainerName { get; set; }

        public String ReportQueueName { get; set; }

        public List<MigrationJob> JobSubmissionHistory { get; set; }

        public void AddFailedObject(Guid jobId, string objectId)
        {
            try
            {
                var job = JobSubmissionHistory.FirstOrDefault(j => j.ID.Equals(jobId));
                if (null == job)
                {
                    // A job id seen for the first time gets a record whose Index is the current
                    // JobSubmissionCount. For example, after two SetJobId calls the new record has
                    // Index 2, which is what FailedObjectsCount matches against.
                    job = new MigrationJob(JobSubmissionCount, jobId);
                    JobSubmissionHistory.Add(job);
                }
                // MigrationJob ignores ids it already holds, so reporting the same object twice
                // counts it once.
                job.AddFailedObject(objectId);
            }
            catch (Exception ex)
            {
                // Errors are logged and swallowed, so a failed record is lost without telling the
                // caller.
                LogService.ActiveLogWriter.WriteError(jobId, Pelvera.DocKIT.UX.View.ata.lyk(), Pelvera.DocKIT.UX.View.ata.lyp(), objectId, ex.Message);
            }

        }

        public bool IsDispatchComplete(Guid jobId)
        {
            try
            {
                // With auto-resubmission off, every job counts as complete at once.
                if (!Product.Project.EnableAutoResubmission)
                    return true;
                var job = JobSubmissionHistory.FirstOrDefault(j => j.ID.Equals(jobId));

                // No record for this id means no failure was ever added, so nothing needs
                // resubmitting.
                if (null == job)
                {
                    return true;
                }
                //Try max of 3 times
                if (this.JobSubmissionCount > 2)
                {
                    if (job.FailedObjectIds.Count > 0)
                    {
                        LogService.ActiveLogWriter.WriteError(jobId, Pelvera.DocKIT.UX.View.ata.lyk(), Pelvera.DocKIT.UX.View.ata.lym(), string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)JobIndex), Pelvera.DocKIT.UX.View.ata.lyn(), string.Format(Pelvera.DocKIT.UX.View.ata.lyo(), job.FailedObjectIds.Count));
                    }
                    return true;
                }
                return job.FailedObjectIds.Count == 0;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(jobId, Pelvera.DocKIT.UX.View.ata.lyk(), Pelvera.DocKIT.UX.View.ata.lym(), string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)JobIndex), ex.Message);
            }
            // Reached only after an exception, which also counts as complete so that dispatch
            // cannot loop on an error.
            return true;
        }

        public void SetJobId(Guid jobId)
        {
            this.JobID = jobId;
            // The incremented count becomes the Index of records that AddFailedObject creates for
            // this submission.
            this.JobSubmissionCount++;
        }

        public int FailedObjectsCount
        {
            get
            {
                try
                {
                    // Matches on Index, not on JobID, so the result is the failure count of the
                    // record created under the current submission count.
                    var job = JobSubmissionHistory.FirstOrDefault(job1 => job1.Index == JobSubmissionCount);
                    if (null == job)
                    {
                        return 0;
                    }
                    return job.FailedObjectIds.Count;
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.lyk(), Pelvera.DocKIT.UX.View.ata.lyl(), string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)JobIndex), ex.Message);
                }
                // -1 means the lookup threw, which is different from 0, meaning no failures were
                // recorded.
                return -1;
            }
        }
    }
}

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public class MigrationJob
    {
        public MigrationJob()
        {
            this.Index = 0;
            this.ID = Guid.Empty;
            FailedObjectIds = new List<String>();
        }

        public MigrationJob(int index, Guid jobId) : this()
        {
            this.Index = index;
            this.ID = jobId;
        }

        public int Index { get; set; }

        public Guid ID { get; set; }

        public List<String> FailedObjectIds { get; set; }

        public void AddFailedObject(string objectId)
        {
            // Contains is a linear scan, which keeps the list free of duplicates.
            if (!FailedObjectIds.Contains(objectId))
            {
                FailedObjectIds.Add(objectId);
            }
        }
    }
}
