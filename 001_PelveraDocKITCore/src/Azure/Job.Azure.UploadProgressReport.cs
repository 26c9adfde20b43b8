/*
 * Carries the progress and outcome of one uploaded object, from its source position and size to
 * its blob name, URL, MD5, target path, completion percentage and result. It holds data only. The
 * constructor gives every string an empty value instead of null and sets most enum fields to
 * starting values, so a fresh record reads as a pending upload with no result yet.
 */
using System;

namespace Pelvera.DocKIT.Core.Azure
{
    public sealed class CMPackageCloudUploadProgressReport
    {
        #region Constructors
        public CMPackageCloudUploadProgressReport()
        {
            // Local time from DateTime.Now, taken when the record is built; a caller must reassign
            // it to stamp a later moment.
            this.ActivityDate = DateTime.Now;
            this.ProjectName = string.Empty;
            // SourceIndex starts at -1 while ContainerIndex starts at 0, so an unset SourceIndex
            // can be told apart from index 0, but an unset ContainerIndex looks the same as
            // container 0.
            this.SourceIndex = -1;
            this.ContainerIndex = 0;
            this.Path = string.Empty;
            this.Size = 0;
            this.ObjectType = FileSystemObjectType.Unknown;
            this.BlobName = string.Empty;
            this.BlobUrl = string.Empty;
            this.ContentMD5 = string.Empty;
            this.TargetPath = string.Empty;
            this.PercentageCompleted = 0;
            // Together these give each new record the state of a pending upload; callers change
            // them as the upload moves on.
            this.EntityState = JobEntityState.Upload;
            this.UploadState = CMPackageCloudUploadState.Pending;
            this.TrackLevel = TrackLevelOptions.BlobUploadCompletion;
            // ActionResult starts at -1 rather than 0, so a record whose result was never set can
            // be told apart from one that holds 0.
            this.ActionResult = -1;
            this.Remarks = string.Empty;
            this.Status = string.Empty;
        }
        #endregion

        public DateTime ActivityDate { get; set; }

        public string ProjectName { get; set; }

        public int SourceIndex { get; set; }

        public int ContainerIndex { get; set; }

        /// <summary>
        /// WebID and UniqueID are not set by the constructor and stay Guid.Empty until assigned.
        /// </summary>
        public Guid WebID { get; set; }

        public Guid UniqueID { get; set; }

        public string Path { get; set; }

        public long Size { get; set; }

        public FileSystemObjectType ObjectType { get; set; }

        public string BlobName { get; set; }

        public string BlobUrl { get; set; }

        public string ContentMD5 { get; set; }

        public string TargetPath { get; set; }

        public int PercentageCompleted { get; set; }

        public JobEntityState EntityState { get; set; }

        public CMPackageCloudUploadState UploadState { get; set; }

        public int ActionResult { get; set; }

        public string Remarks { get; set; }

        public string Status { get; set; }

        /// <summary>
        /// UploadFileType is the one enum the constructor leaves alone, so it starts at its zero
        /// value.
        /// </summary>
        public CMPackageUploadFileType UploadFileType { get; set; }

        public TrackLevelOptions TrackLevel { get; set; }
    }
}
