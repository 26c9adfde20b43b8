/*
 * Carries per-run counters for files and folders: processed, ignored and in error, new-folder
 * outcomes, and processed and source sizes. Callers can fill one instance through the full
 * constructor or through the setters, then fold many per-item instances into one total with Add,
 * which sums every counter field into the receiver. The only field that is not summed is the
 * new-folder flag, which is OR-ed, so the total reports true once any merged item did.
 */
using System;
using Pelvera.Common;

namespace Pelvera.DMS
{
    public class StatisticsInformation
    {
        #region "Properties"

        public int FilesProcessed { get; set; }
        public int FoldersProcessed { get; set; }
        public int FilesIgnored { get; set; }
        public int FoldersIgnored { get; set; }
        public int FilesError { get; set; }
        public int FoldersError { get; set; }
        public bool IsNewFolderAvailable { get; set; }
        public int NewFolderSuccess { get; set; }
        public int NewFolderFailed { get; set; }
        public double ProcessedSize { get; set; }
        public double SourceSize { get; set; }
        public int SourceFiles { get; set; }
        public int SourceFolders { get; set; }

        #endregion

        #region Constructors

        public StatisticsInformation() { }

        /// <summary>
        /// Parameters map one to one onto properties; processedSize comes before sourceSize in the
        /// signature, so callers passing positional doubles must keep that order even though the
        /// body assigns SourceSize first.
        /// </summary>
        public StatisticsInformation(int fileProcessed, int folderProcessed, int fileIgnored, int folderIgnored, int fileError, int folderError, bool IsNewAvailable, int newSuccess, int newFailed, double processedSize, double sourceSize, int sourceFiles, int sourceFolders)
        {
            this.FilesProcessed = fileProcessed;
            this.FoldersProcessed = folderProcessed;
            this.FilesIgnored = fileIgnored;
            this.FoldersIgnored = folderIgnored;
            this.FilesError = fileError;
            this.FoldersError = folderError;
            this.IsNewFolderAvailable = IsNewAvailable;
            this.NewFolderSuccess = newSuccess;
            this.NewFolderFailed = newFailed;
            this.SourceSize = sourceSize;
            this.ProcessedSize = processedSize;
            this.SourceFiles = sourceFiles;
            this.SourceFolders = sourceFolders;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Adds the given Statistics Information 
        /// </summary>
        /// <param name="ItemStatistics"></param>
        /// <returns></returns>
        public bool Add(StatisticsInformation ItemStatistics)
        {
            // Each field is added in place, so a running total is built by calling Add once per
            // item on the same instance, e.g. FilesProcessed 3 plus an item with 2 gives 5. A null
            // argument throws on the first read, before any field changes, and the catch turns
            // that into false. Int additions in the default unchecked context wrap on overflow
            // instead of throwing, so false does not signal overflow.
            try
            {
                this.FilesProcessed += ItemStatistics.FilesProcessed;
                this.FoldersProcessed += ItemStatistics.FoldersProcessed;

                this.FilesIgnored += ItemStatistics.FilesIgnored;
                this.FoldersIgnored += ItemStatistics.FoldersIgnored;

                this.FilesError += ItemStatistics.FilesError;
                this.FoldersError += ItemStatistics.FoldersError;

                // Sticky OR: false plus true gives true, and a later false item cannot reset it.
                this.IsNewFolderAvailable = ItemStatistics.IsNewFolderAvailable || this.IsNewFolderAvailable;
                this.NewFolderSuccess += ItemStatistics.NewFolderSuccess;
                this.NewFolderFailed += ItemStatistics.NewFolderFailed;

                this.ProcessedSize += ItemStatistics.ProcessedSize;
                this.SourceSize += ItemStatistics.SourceSize;

                this.SourceFiles += ItemStatistics.SourceFiles;
                this.SourceFolders += ItemStatistics.SourceFolders;
            }
            catch (Exception) { return false; }
            // True only means no exception occurred; the receiver has then absorbed every field of
            // the argument.
            return true;
        }
        #endregion   //Public Methods
    }

}
