/*
 * Holds one row of job history for binding: file, job and status text, start and end times, counts
 * and sizes, an icon and two flags. Every property keeps a private field, and its setter stores
 * the value first and then calls OnPropertyChanged with a name from DockitMessages, so a listener
 * that reads the property back sees the new value. No setter compares old and new values, so
 * assigning the same value again still makes the call. No property is computed from another.
 */
using System;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class ProjectHistoriesModel : ViewModelBase
    {
        /// <summary>
        /// The string fields that start as string.Empty read back as empty text before anything is
        /// set, while _reginalStartDate, _reginalEndDate, _noOfFiles, _uploadedSize and _noOfItems
        /// start null instead.
        /// </summary>
        private string _fileName = string.Empty;
        private string _filePath = string.Empty;
        private string _status = string.Empty;
        private bool _isRunning;
        /// <summary>
        /// _startDate and _endDate default to DateTime.MinValue until assigned.
        /// </summary>
        private DateTime _startDate;
        private DateTime _endDate;
        private string _elapsedTime = string.Empty;
        private BitmapSource _myIcon;
        private string _jobName = string.Empty;
        private string _reginalStartDate;
        private string _reginalEndDate;
        private string _noOfFiles;
        private string _uploadedSize;
        private bool _isAzureMigrationStage;
        private string _jobType = string.Empty;
        private long _uploadedSizeInBytes;
        private string _noOfItems;

        public string FileName
        {
            get { return _fileName; }
            set
            {
                _fileName = value;
                OnPropertyChanged(DockitMessages.FileName);
            }
        }
        public string FilePath
        {
            get { return _filePath; }
            set
            {
                _filePath = value;
                OnPropertyChanged(DockitMessages.FilePath);
            }
        }

        public string Status
        {
            get { return _status; }
            set
            {
                _status = value;
                OnPropertyChanged(DockitMessages.Status);
            }
        }
        public bool IsRunning
        {
            get { return _isRunning; }
            set
            {
                _isRunning = value;
                OnPropertyChanged(DockitMessages.IsRunning);
            }
        }
        public DateTime StartDate
        {
            get { return _startDate; }
            set
            {
                _startDate = value;
                OnPropertyChanged(DockitMessages.StartDate);
            }
        }
        public DateTime EndDate
        {
            get { return _endDate; }
            set
            {
                _endDate = value;
                OnPropertyChanged(DockitMessages.EndDate);
            }
        }
        /// <summary>
        /// ElapsedTime is plain text set by the caller; it is not worked out from StartDate and
        /// EndDate, so changing those leaves it as it was.
        /// </summary>
        public string ElapsedTime
        {
            get { return _elapsedTime; }
            set
            {
                _elapsedTime = value;
                OnPropertyChanged(DockitMessages.ElapsedTime);
            }
        }
        public BitmapSource MyIcon
        {
            get { return _myIcon; }
            set
            {
                _myIcon = value;
                OnPropertyChanged(DockitMessages.MyIcon);
            }
        }
        public string JobName
        {
            get { return _jobName; }
            set
            {
                _jobName = value;
                OnPropertyChanged(DockitMessages.JobName);
            }
        }
        /// <summary>
        /// ReginalStartDate is a separate string from StartDate; setting either one leaves the
        /// other untouched, so both must be set to keep them in step.
        /// </summary>
        public string ReginalStartDate
        {
            get { return _reginalStartDate; }
            set
            {
                _reginalStartDate = value;
                OnPropertyChanged(DockitMessages.ReginalStartDate);
            }
        }
        public string ReginalEndDate
        {
            get { return _reginalEndDate; }
            set
            {
                _reginalEndDate = value;
                OnPropertyChanged(DockitMessages.ReginalEndDate);
            }
        }
        /// <summary>
        /// NoOfFiles and NoOfItems are text, not numbers, so any arithmetic on them needs parsing
        /// by the caller.
        /// </summary>
        public string NoOfFiles
        {
            get { return _noOfFiles; }
            set
            {
                _noOfFiles = value;
                OnPropertyChanged(DockitMessages.NoOfFiles);
            }
        }
        /// <summary>
        /// UploadedSize and UploadedSizeInBytes are stored apart: a caller that sets
        /// UploadedSizeInBytes to 2048 still has to set UploadedSize itself, since neither setter
        /// updates the other.
        /// </summary>
        public string UploadedSize
        {
            get { return _uploadedSize; }
            set
            {
                _uploadedSize = value;
                OnPropertyChanged(DockitMessages.UploadedSize);
            }
        }
        public bool IsAzureMigrationStage
        {
            get { return _isAzureMigrationStage; }
            set
            {
                _isAzureMigrationStage = value;
                OnPropertyChanged(DockitMessages.IsAzureMigrationStage);
            }
        }
        public string JobType
        {
            get { return _jobType; }
            set
            {
                _jobType = value;
                OnPropertyChanged(DockitMessages.JobType);
            }
        }
        public long UploadedSizeInBytes
        {
            get { return _uploadedSizeInBytes; }
            set
            {
                _uploadedSizeInBytes = value;
                OnPropertyChanged(DockitMessages.UploadedSizeInBytes);
            }
        }
        public string NoOfItems
        {
            get { return _noOfItems; }
            set
            {
                _noOfItems = value;
                OnPropertyChanged(DockitMessages.NoOfItems);
            }
        }
    }
}
