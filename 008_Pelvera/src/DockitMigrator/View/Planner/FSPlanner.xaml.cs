/*
 * Scans the chosen source files and folders on background threads before a SharePoint import and
 * sorts every item into valid, warning or error buckets. Each finding is written as one delimited
 * line to a notification file, and the error-details view and the Excel export read that file back
 * through OleDb, filtered by error id. Validate starts the clock, the looping progress animations
 * and the report writer. GetNotification then spreads the path list over Parallel.ForEach, waits
 * for the ManualResetEvent and every queued task, checks the site quota and mandatory fields, and
 * hands ShowResult to the dispatcher. Worker threads share the counters through Interlocked and
 * share the report stream under writingLock.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.ComponentModel;
using System.Windows.Threading;
using System.Net.NetworkInformation;
using System.Net;
using System.IO;
using System.Collections.ObjectModel;
using Pelvera.DMS;
using Pelvera.Windows;
using System.Data.OleDb;
using System.Threading;
using System.Text;
using System.Reflection;
using System.Security.Principal;
using Pelvera.DocKIT.UX;
using Pelvera.DocKIT.Utilities;
using System.DirectoryServices.AccountManagement;
using System.DirectoryServices;
using Microsoft.Win32;
using System.Security.AccessControl;
using Pelvera.XPlica;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.SharePoint;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.Dockit.Planner.Core;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;

#endregion

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Interaction logic for FSPlanner.xaml
    /// </summary>
    public partial class FSPlanner : Page, System.ComponentModel.INotifyPropertyChanged
    {
        #region Variables

        /// <summary>
        /// Read by GetPathList() as the row source, either the batch workbook or the items table,
        /// and by CheckSitecollectionValidity for the site's authentication mode and user name when
        /// the task is not a batch.
        /// </summary>
        public Pelvera.Dockit.Importing.Model.TaskSettings _taskSettings;
        /// <summary>
        /// Source paths to scan, filled by a constructor or by GetPathList(). GetPathList(string)
        /// compares its Count with ProcessedCount to tell when it is handling the last path.
        /// </summary>
        private System.Collections.Generic.List<string> _pathList = new System.Collections.Generic.List<string>();
        /// <summary>
        /// Backs CanProceed. StopValidation clears it, and the workers test it on entry and between
        /// steps, so already started tasks keep enumerating but stop classifying and counting
        /// items.
        /// </summary>
        private bool _canContinue = true;
        private bool _isValidationRunning;
        /// <summary>
        /// Set only when a missing path is the last one counted by GetPathList(string). It makes
        /// GetNotification skip the quota and mandatory-field checks.
        /// </summary>
        private bool _hasInvalidPath;
        private bool _isBatchTask;
        private bool _isO365;
        /// <summary>
        /// Set when the batch credential dialog is accepted. In batch mode
        /// CheckSitecollectionValidity returns before contacting the site unless this is true.
        /// </summary>
        private bool _credentialsForBatchTask;
        private int _processedCount;
        private FSSharePointConnection SPconnectionPage = null;
        /// <summary>
        /// Set by CheckNetwork to the first interface's Speed divided by 1,000,000 in long
        /// division, so 100,000,000 bits per second gives 100 and 1,500,000 gives 1.
        /// </summary>
        private double k;
        /// <summary>
        /// Milliseconds that PingCalculation's single request took, from ticks divided by 10,000.
        /// </summary>
        private double PingTime = 0;
        /// <summary>
        /// TotalFileNo counts every file that enters GetFilesInfo. TotalFileSize is accumulated by
        /// the recursive GetFiles enumeration through its ref argument, not by GetFilesInfo, and it
        /// is the figure used for the quota check.
        /// </summary>
        private long TotalFileNo = 0;
        private long TotalFileSize = 0;
        /// <summary>
        /// Files whose name contains a character from invalidFileNameChars. Display shows these in
        /// the warning row.
        /// </summary>
        private long Total290FileNo = 0;
        private long Total290FileSize = 0;
        /// <summary>
        /// Files counted in the error row: blocked macro extension, length over MaxFileSize, or a
        /// name longer than MaxLength, together with their summed bytes.
        /// </summary>
        private long TotalFileExceedingPath = 0;
        private long TotalFileExceedingPathSize = 0;
        /// <summary>
        /// Files that passed every file check in GetFilesInfo, with their summed bytes. Display
        /// shows these in the valid row.
        /// </summary>
        private long Total300FileNo = 0;
        private long Total300FileSize = 0;
        /// <summary>
        /// TotalFolderNo counts every folder that enters GetDirectoriesTask, including the root of
        /// each directory path.
        /// </summary>
        private long TotalFolderNo = 0;
        /// <summary>
        /// Folders whose name is neither too long nor contains an invalid character.
        /// </summary>
        private long Total290FolderNo = 0;
        /// <summary>
        /// Folders whose name is longer than MaxLength or contains an invalid character. They sit
        /// in the warning row, whereas long-named files go to the error row.
        /// </summary>
        private long TotalFolderExceedingPath = 0;
        private long BlockedFolderNo = 0;
        /// <summary>
        /// Set to 128 by Validate and compared with the length of the item's Name, the last path
        /// segment, not the full path.
        /// </summary>
        private double MaxLength;
        /// <summary>
        /// Set by Validate to 2,147,483,648 bytes, which is 2 × GB. A file must be strictly larger
        /// than this to be flagged.
        /// </summary>
        private double MaxFileSize;
        /// <summary>
        /// These flags become true once any item trips the matching check and are never reset
        /// during a run. ShowResult uses them to decide which panels and rows appear.
        /// IsInvalidCharacterFolder and IsPathLonger are set by files as well as folders.
        /// </summary>
        private bool IsInvalidCharacterFolder = false;
        private bool IsBlockedFileType = false;
        private bool IsPathLonger = false;
        private bool IsLargeSizedFile = false;
        /// <summary>
        /// Counts both folders and files that carry the Hidden attribute. SystemFolderCount
        /// likewise counts both for the System attribute.
        /// </summary>
        private long HiddenFolderCount = 0;
        private long SystemFolderCount = 0;
        private bool _mandatoryFieldExists;
        /// <summary>
        /// Reset at the start of CheckSitecollectionValidity and set only when the site reports
        /// that TotalFileSize exceeds its quota.
        /// </summary>
        private bool IsQuotaExceed = false;
        /// <summary>
        /// These rows start at the enum default, Visibility.Visible. ShowResult only ever collapses
        /// them.
        /// </summary>
        private Visibility _successSQ;
        private Visibility _successMC;
        private Visibility _errorsSQ;
        private Visibility _errorsMC;
        private Visibility _successICF;
        private Visibility _successLSF;
        private Visibility _successLFP;
        private Visibility _successBFT;
        private Visibility _warningsICF;
        private Visibility _errorsLSF;
        private Visibility _warningsLFP;
        private Visibility _errorsBFT;
        private long FolderMultipleTimeFound = 0;
        /// <summary>
        /// Counts folders and files for which HasInheritedAccess returned false.
        /// </summary>
        private long UniquePermissionsFoldercount = 0;
        /// <summary>
        /// Items whose access raised UnauthorizedAccessException during classification or
        /// enumeration setup.
        /// </summary>
        private long UnauthorizedCount = 0;
        /// <summary>
        /// Started by Validate and stopped in ShowResult. _timer_Tick reads it to show the elapsed
        /// time.
        /// </summary>
        private Stopwatch stopWatch;
        private DispatcherTimer _timer;
        /// <summary>
        /// Each holds the most recent task started by GetFilesTask. Every such task is also kept in
        /// tasks, which is what the waiting code uses.
        /// </summary>
        private Task _folderTask;
        private Task _fileTask;
        public ISPListInfo _targetList;
        private Pelvera.DocKIT.Utilities.SPClaimsContext context;
        /// <summary>
        /// Filled by GetCredentialsInfo or copied from the connection page. When it is non-null,
        /// CheckSitecollectionValidity builds the site context from these cookies instead of from
        /// Credential.
        /// </summary>
        CookieContainer _cookies = null;
        ICredentials _credentials = null;
        /// <summary>
        /// Created in Validate and used by HasInheritedAccess, so the permission check depends on
        /// Validate having run.
        /// </summary>
        NTFSAttributeReader ntfsAttrReader;
        /// <summary>
        /// These constants are doubles so that SizeSuffix divides in floating point. GB * KB is
        /// 2^40 and marks the TB threshold.
        /// </summary>
        private const double KB = 1024;
        private const double MB = 1024 * 1024;
        private const double GB = 1024 * 1024 * 1024;

        /// <summary>
        /// Report writer opened by Validate and closed at the end of ShowResult. Once the header
        /// line is written, every write goes through LogReport under writingLock.
        /// </summary>
        private StreamWriter sw;
        private bool _isCancelRequestForSave;

        /// <summary>
        /// Each animation runs 0 to 100 over 2 to 2.75 seconds. Validate sets AutoReverse and the
        /// storyboards repeat forever, so each bar sweeps up and down. The different durations keep
        /// the bars out of step.
        /// </summary>
        DoubleAnimation da1 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2));
        DoubleAnimation da2 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2.25));
        DoubleAnimation da3 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2.50));
        DoubleAnimation da4 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2.75));
        DoubleAnimation da5 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2));
        DoubleAnimation da6 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2.25));
        DoubleAnimation da7 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2.50));
        DoubleAnimation da8 = new DoubleAnimation(0, 100, TimeSpan.FromSeconds(2.75));

        /// <summary>
        /// One storyboard per animation. They start in Validate and are all stopped on the UI
        /// thread in GetNotification before ShowResult runs.
        /// </summary>
        Storyboard sb1 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb2 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb3 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb4 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb5 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb6 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb7 = new System.Windows.Media.Animation.Storyboard();
        Storyboard sb8 = new System.Windows.Media.Animation.Storyboard();
        /// <summary>
        /// These start Collapsed, unlike the fields above. ShowResult makes each one visible only
        /// when its count is above zero.
        /// </summary>
        private Visibility _hiddenFolder = Visibility.Collapsed;
        private Visibility _systemFolder = Visibility.Collapsed;
        private Visibility _folderMTFD = Visibility.Collapsed;
        private Visibility _uniquePermissions = Visibility.Collapsed;
        private Visibility _unAuthorized = Visibility.Collapsed;
        /// <summary>
        /// Matched with IndexOfAny against the item's Name only. A hit puts a file into the warning
        /// bucket with id 0, and puts a folder into TotalFolderExceedingPath unless its name is
        /// already too long.
        /// </summary>
        private char[] invalidFileNameChars = new char[] { '\"', '#', '%', '&', '*', ':', '<', '>', '?', '/', '{', '|', '}', '~', '\\' };
        String[] AssumedExtensions = new String[] { "xlsm", "docm" };
        /// <summary>
        /// Every Task started by GetFilesTask. Adds, the tick's scan and GetNotification's snapshot
        /// all lock on this list itself.
        /// </summary>
        private List<Task> tasks = new List<Task>();
        /// <summary>
        /// Starts unsignalled, and GetNotification's background task blocks on it. It is set by the
        /// timer tick once every queued task has completed, by GetPathList(string) after a single
        /// file, and for a missing path that is processed last.
        /// </summary>
        private readonly ManualResetEvent mr = new ManualResetEvent(false);
        public string _destinationPath = string.Empty;
        public List<string> _mandatoryFields = new List<string>();
        /// <summary>
        /// Separator between the quoted fields of each notification line.
        /// </summary>
        private string Delimiter = "^~^";
        /// <summary>
        /// Replaced with a new collection by every GetErrorDetails call and every export, then
        /// bound to lvErrorList.
        /// </summary>
        private ObservableCollection<NotificationItem> allErrors = new ObservableCollection<NotificationItem>();
        /// <summary>
        /// Serialises LogReport writes from concurrent worker threads so that lines never
        /// interleave.
        /// </summary>
        private object writingLock = new object();
        private string _savePath = string.Empty;

        #endregion Variables

        #region Constructors

        /// <summary>
        /// Leaves _pathList empty, so GetPathList() must be called to fill it before Validate.
        /// </summary>
        public FSPlanner()
        {
            InitializeComponent();
            // Makes XAML bindings resolve against this page, so the Visibility properties and
            // PropertyChanged drive the result rows.
            DataContext = this;
        }

        public FSPlanner(List<string> pathList)
        {
            InitializeComponent();
            DataContext = this;
            // Stores the caller's list reference, not a copy, so later changes by either side show
            // in both.
            _pathList = pathList;
        }

        public FSPlanner(List<string> pathList, FSSharePointConnection SPconnectionPage)
        {
            InitializeComponent();
            DataContext = this;
            _pathList = pathList;
            // When this is set, CheckSitecollectionValidity takes the web URL, cookies and
            // credential from it, and CheckMandatoryFields takes its field list from it.
            this.SPconnectionPage = SPconnectionPage;
        }

        #endregion Constructors

        #region Properties

        /// <summary>
        /// SavePathDetails refuses to export while this is true. Validate sets it, and ShowResult
        /// clears it and tells the host page.
        /// </summary>
        public bool IsValidationRunning
        {
            get { return _isValidationRunning; }
            set { _isValidationRunning = value; }
        }

        public bool CanProceed
        {
            get { return _canContinue; }
            set { _canContinue = value; }
        }

        /// <summary>
        /// Chooses the batch workbook as the path source, makes GetNotification prompt for
        /// credentials first, and makes the quota check depend on CredentialsForBatchTask.
        /// </summary>
        public bool IsBatchTask
        {
            get { return _isBatchTask; }
            set { _isBatchTask = value; }
        }

        public bool IsO365
        {
            get { return _isO365; }
            set { _isO365 = value; }
        }

        public bool CredentialsForBatchTask
        {
            get { return _credentialsForBatchTask; }
            set { _credentialsForBatchTask = value; }
        }

        /// <summary>
        /// Counts paths handed to GetPathList(string). It is compared with _pathList.Count to spot
        /// the last path.
        /// </summary>
        public int ProcessedCount
        {
            get { return _processedCount; }
            set { _processedCount = value; }
        }

        /// <summary>
        /// Reads only the first interface that GetAllNetworkInterfaces returns, stores its speed in
        /// megabits in k, then times a request.
        /// </summary>
        private void CheckNetwork()
        {
            NetworkInterface[] networkInterfaces = NetworkInterface.GetAllNetworkInterfaces();
            IPv4InterfaceStatistics stats = networkInterfaces[0].GetIPv4Statistics();
            var speed = networkInterfaces[0].Speed;
            k = speed / 1000000;
            PingCalculation();
        }

        /// <summary>
        /// Times one blocking GET from before the request to after the response or failure.
        /// WebException is swallowed, so a failed request still records how long it took.
        /// </summary>
        private void PingCalculation()
        {
            DateTime before = DateTime.Now;
            try
            {
                System.Net.HttpWebRequest request = (HttpWebRequest)WebRequest.Create("https://planner-demo.example:9099/_vti_bin/SiteProvisioningService.svc");
                request.Method = "GET";
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException)
            {
            }
            // 10,000 ticks make one millisecond, so 25,000,000 ticks store 2500.
            PingTime = System.DateTime.Now.Subtract(before).Ticks / 10000;
        }

        /// <summary>
        /// Each setter raises PropertyChanged under the property's own name, so bound result rows
        /// refresh. ShowResult calls them on the UI thread.
        /// </summary>
        public Visibility SuccessSQ
        {
            get { return _successSQ; }
            set { _successSQ = value; NotifyPropertyChanged("SuccessSQ"); }
        }

        public Visibility SuccessMC
        {
            get { return _successMC; }
            set { _successMC = value; NotifyPropertyChanged("SuccessMC"); }
        }

        public Visibility ErrorsSQ
        {
            get { return _errorsSQ; }
            set { _errorsSQ = value; NotifyPropertyChanged("ErrorsSQ"); }
        }

        public Visibility ErrorsMC
        {
            get { return _errorsMC; }
            set { _errorsMC = value; NotifyPropertyChanged("ErrorsMC"); }
        }

        public Visibility SuccessICF
        {
            get { return _successICF; }
            set { _successICF = value; NotifyPropertyChanged("SuccessICF"); }
        }

        public Visibility SuccessLSF
        {
            get { return _successLSF; }
            set { _successLSF = value; NotifyPropertyChanged("SuccessLSF"); }
        }

        public Visibility SuccessLFP
        {
            get { return _successLFP; }
            set { _successLFP = value; NotifyPropertyChanged("SuccessLFP"); }
        }

        public Visibility SuccessBFT
        {
            get { return _successBFT; }
            set { _successBFT = value; NotifyPropertyChanged("SuccessBFT"); }
        }

        public Visibility WarningsICF
        {
            get { return _warningsICF; }
            set { _warningsICF = value; NotifyPropertyChanged("WarningsICF"); }
        }

        public Visibility ErrorsLSF
        {
            get { return _errorsLSF; }
            set { _errorsLSF = value; NotifyPropertyChanged("ErrorsLSF"); }
        }

        public Visibility WarningsLFP
        {
            get { return _warningsLFP; }
            set { _warningsLFP = value; NotifyPropertyChanged("WarningsLFP"); }
        }

        public Visibility ErrorsBFT
        {
            get { return _errorsBFT; }
            set { _errorsBFT = value; NotifyPropertyChanged("ErrorsBFT"); }
        }

        public Visibility FolderMTFD
        {
            get { return _folderMTFD; }
            set { _folderMTFD = value; NotifyPropertyChanged("FolderMTFD"); }
        }

        public Visibility UniquePermissions
        {
            get { return _uniquePermissions; }
            set { _uniquePermissions = value; NotifyPropertyChanged("UniquePermissions"); }
        }

        public Visibility UnAuthorized
        {
            get { return _unAuthorized; }
            set { _unAuthorized = value; NotifyPropertyChanged("UnAuthorized"); }
        }

        public Visibility HiddenFolder
        {
            get { return _hiddenFolder; }
            set { _hiddenFolder = value; NotifyPropertyChanged("HiddenFolder"); }
        }

        public Visibility SystemFolder
        {
            get { return _systemFolder; }
            set { _systemFolder = value; NotifyPropertyChanged("SystemFolder"); }
        }

        #endregion Properties

        #region EventHandlers

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Copies nothing and raises only when a handler is attached. Handlers run on whichever
        /// thread calls the setter.
        /// </summary>
        private void NotifyPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Runs on the dispatcher at the 1 ms interval Validate sets, though the dispatcher decides
        /// the actual rate. It refreshes the clock and signals mr once every queued task has
        /// completed.
        /// </summary>
        void _timer_Tick(object sender, EventArgs e)
        {
            try
            {
                if (stopWatch.IsRunning)
                {
                    TimeSpan ts = stopWatch.Elapsed;
                    // Shows minutes, seconds and hundredths with hours dropped: 1 minute 5.437
                    // seconds gives "01:05:43".
                    string elapsedTime = String.Format("{0:00}:{1:00}:{2:00}",
                    ts.Minutes, ts.Seconds,
                    ts.Milliseconds / 10);

                    lblTime.Text = elapsedTime;
                }

                // Returns at the first unfinished task. Only when the list is non-empty and every
                // task has completed is mr set, which releases GetNotification's wait.
                lock (tasks)
                if (tasks.Count > 0)
                {
                    foreach (Task task in tasks)
                    {
                        try
                        {
                            if (!task.IsCompleted)
                                return;
                        }
                        catch (Exception)
                        {
                        }
                    }

                    //All the tasks have been finished...                
                    mr.Set();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Handles one directory path. A task enumerates every file below it and classifies them
        /// four at a time, the root folder is classified directly, and a second task classifies
        /// every subfolder. Both tasks go into tasks so that the tick and GetNotification wait for
        /// them.
        /// </summary>
        private void GetFilesTask(string path)
        {
            DirectoryInfo dirInfo = new DirectoryInfo(path);
            try
            {
                var options1 = new ParallelOptions()
                {
                    MaxDegreeOfParallelism = 4
                };
                // GetFiles walks all subdirectories and adds sizes into TotalFileSize through the
                // ref argument, so that total grows while this task runs. Exceptions inside the
                // task do not reach the catch blocks below; they surface in GetNotification's
                // WaitAll.
                _fileTask = Task.Factory.StartNew(() =>
                {
                    Parallel.ForEach(Pelvera.Dockit.Importing.Model.IO.File.GetFiles(dirInfo.FullName, SearchOption.AllDirectories, true, ref TotalFileSize), options1, (file1) =>
                    {
                        GetFilesInfo(file1);
                    });
                });
                lock (tasks) tasks.Add(_fileTask);

                // The root folder is classified here on the calling thread because the folder
                // enumeration below yields its subfolders.
                GetDirectoriesTask(path);

                _folderTask = Task.Factory.StartNew(() =>
                {
                    Parallel.ForEach(Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(dirInfo.FullName, SearchOption.AllDirectories, true), options1, (dir1) =>
                    {
                        GetDirectoriesTask(dir1);
                    });
                });
                lock (tasks) tasks.Add(_folderTask);
            }
            catch (UnauthorizedAccessException)
            {
                // Reached only when an exception is thrown synchronously while starting the work.
                // The folder is then counted as inaccessible and logged with id 8.
                Interlocked.Increment(ref UnauthorizedCount);
                LogReport(8, dirInfo.FullName, "");
            }
            catch (Exception ee)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Getting Folders and Files Exception : {0}", ee.Message);
            }
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
        }

        private void Rescan_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Only clears CanProceed. Running tasks finish their enumeration without counting, and
        /// GetNotification still goes on to ShowResult with the counts reached so far.
        /// </summary>
        private void StopValidation(object sender, RoutedEventArgs e)
        {
            CanProceed = false;
        }

        #endregion EventHandlers

        #region Methods

        /// <summary>
        /// Entry point of a scan: it sets limits, opens the report file, starts the animations and
        /// launches GetNotification. It returns while the scan continues in the background.
        /// </summary>
        public void Validate()
        {
            try
            {
                _isValidationRunning = true;
                _timer = new DispatcherTimer();
                _timer.Tick += new EventHandler(_timer_Tick);
                // A 1 ms interval keeps the clock display current and makes the all-tasks-finished
                // check run often.
                _timer.Interval = new TimeSpan(0, 0, 0, 0, 1); // every millisecond  

                stopWatch = new Stopwatch();
                stopWatch.Start();
                _timer.Start();

                MaxLength = 128.0;
                MaxFileSize = 2147483648.0;
                da1.AutoReverse = true;
                da2.AutoReverse = true;
                da3.AutoReverse = true;
                da4.AutoReverse = true;
                da5.AutoReverse = true;
                da6.AutoReverse = true;
                da7.AutoReverse = true;
                da8.AutoReverse = true;
                ntfsAttrReader = new NTFSAttributeReader();
                // CreateDirectory is called only if the folder is missing, so the StreamWriter
                // below can open its file.
                if (!Directory.Exists(Pelvera.DMS.TaskManager.CommonUserDataPath + @"\DockitAgent\SharePoint\"))
                {
                    Directory.CreateDirectory(Pelvera.DMS.TaskManager.CommonUserDataPath + @"\DockitAgent\SharePoint\");
                }
                // Passing false overwrites any earlier report, so each run starts fresh.
                // Encoding.Unicode writes UTF-16.
                sw = new StreamWriter(Pelvera.DMS.TaskManager.CommonUserDataPath + @"\DockitAgent\SharePoint\NotificationExportDetail.dxp", false, Encoding.Unicode);
                // Header line of three quoted fields, written before any worker can call
                // LogReport.
                sw.WriteLine("\"" + Product.DKFSAgentBrowserName + "\"" + Delimiter + "\"" + "NoUsername" + "\"" + Delimiter + "\"" + "NoPCDomain" + "\"");
                sw.Flush();

                // Animations are bound to RangeBase.ValueProperty of the bars in this order: da1
                // to pb1, da2 to pb2, da3 to pb4, da4 to pb5, da5 to pb3, da6 to pb6, da7 to pb8
                // and da8 to pb7.
                Storyboard.SetTarget(da1, pb1);
                Storyboard.SetTargetProperty(da1, new PropertyPath(RangeBase.ValueProperty));
                Storyboard.SetTarget(da2, pb2);
                Storyboard.SetTargetProperty(da2, new PropertyPath(RangeBase.ValueProperty));

                Storyboard.SetTarget(da3, pb4);
                Storyboard.SetTargetProperty(da3, new PropertyPath(RangeBase.ValueProperty));
                Storyboard.SetTarget(da4, pb5);
                Storyboard.SetTargetProperty(da4, new PropertyPath(RangeBase.ValueProperty));

                Storyboard.SetTarget(da5, pb3);
                Storyboard.SetTargetProperty(da5, new PropertyPath(RangeBase.ValueProperty));
                Storyboard.SetTarget(da6, pb6);
                Storyboard.SetTargetProperty(da6, new PropertyPath(RangeBase.ValueProperty));

                Storyboard.SetTarget(da7, pb8);
                Storyboard.SetTargetProperty(da7, new PropertyPath(RangeBase.ValueProperty));
                Storyboard.SetTarget(da8, pb7);
                Storyboard.SetTargetProperty(da8, new PropertyPath(RangeBase.ValueProperty));

                sb1.RepeatBehavior = RepeatBehavior.Forever;
                sb1.Children.Add(da1);
                sb1.Begin();

                sb2.RepeatBehavior = RepeatBehavior.Forever;
                sb2.Children.Add(da2);
                sb2.Begin();

                sb3.RepeatBehavior = RepeatBehavior.Forever;
                sb3.Children.Add(da3);
                sb3.Begin();

                sb4.RepeatBehavior = RepeatBehavior.Forever;
                sb4.Children.Add(da4);
                sb4.Begin();

                sb5.RepeatBehavior = RepeatBehavior.Forever;
                sb5.Children.Add(da5);
                sb5.Begin();

                sb6.RepeatBehavior = RepeatBehavior.Forever;
                sb6.Children.Add(da6);
                sb6.Begin();

                sb7.RepeatBehavior = RepeatBehavior.Forever;
                sb7.Children.Add(da7);
                sb7.Begin();

                sb8.RepeatBehavior = RepeatBehavior.Forever;
                sb8.Children.Add(da8);
                sb8.Begin();

                // For a batch task this shows the credential dialog on this thread before the
                // background scan starts.
                try
                {
                    GetNotification("");
                }
                catch (Exception ex)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Exception in -->GetPathList :>{0}", ex.Message);
                }
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Exception in -->Validate :{0}", e.Message);
            }
        }

        /// <summary>
        /// Called in parallel for each source path. A file is classified at once and releases mr
        /// itself because it queues no tasks. A directory queues tasks. A missing path is logged,
        /// and it sets _hasInvalidPath and mr only when it is the last one counted.
        /// </summary>
        private void GetPathList(string q)
        {
            ProcessedCount++;
            if (File.Exists(q))
            {
                GetFilesInfo(q);
                mr.Set();
            }
            else if (Directory.Exists(q))
            {
                GetFilesTask(q);
            }
            else
            {
                // With three paths, a missing path is flagged only if ProcessedCount has reached 3
                // when it is handled. A missing path handled first sees 1 and is only logged.
                if (_pathList.Count == ProcessedCount)
                {
                    _hasInvalidPath = true;
                    mr.Set();
                }
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "{0} : {1}", new object[] { "Invalid Path", q });
            }
        }

        /// <summary>
        /// The background work is an async lambda passed to StartNew and is not awaited. This
        /// method returns at once, and its catch sees only exceptions thrown while starting the
        /// work.
        /// </summary>
        private void GetNotification(string search)
        {
            try
            {
                if (IsBatchTask)
                {
                    GetCredentialsInfo();
                }
                Task.Factory.StartNew(async () =>
                {
                    var options = new ParallelOptions()
                    {
                        MaxDegreeOfParallelism = 4
                    };
                    // Up to four paths are handled at once. Each directory path starts its own
                    // inner parallel loops.
                    Parallel.ForEach(_pathList, options, (path) =>
                    {
                        GetPathList(path);
                    });
                    // Blocks this pool thread until mr is set by the tick, by a single-file path
                    // or by a last missing path.
                    mr.WaitOne();
                    Task[] queued;
                    // Takes a snapshot under the lock so that WaitAll does not enumerate a list
                    // that workers may still be adding to.
                    lock (tasks) queued = tasks.ToArray();
                    try
                    {
                        Task.WaitAll(queued);
                    }
                    catch (AggregateException)
                    {
                    }
                    CheckNetwork();
                    // Skips the site quota and mandatory-field checks when a missing path was
                    // flagged.
                    if (!_hasInvalidPath)
                    {
                        await CheckSitecollectionValidity();
                        CheckMandatoryFields();
                    }
                    // The storyboards must be stopped on the UI thread before ShowResult.
                    // Otherwise the running animations would keep overriding the bar values it
                    // sets.
                    this.Dispatcher.Invoke(new Action(() =>
                    {
                    sb1.Stop();
                    sb5.Stop();
                    sb2.Stop();
                    sb6.Stop();
                    sb3.Stop();
                    sb7.Stop();
                    sb4.Stop();
                    sb8.Stop();
                    }));
                    this.Dispatcher.Invoke(new Action(ShowResult), System.Windows.Threading.DispatcherPriority.Background);
                });
            }
            catch (Exception e1)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Exception in GetNotification : {0}", e1.Message);
            }
        }

        /// <summary>
        /// Appends one path per row from the batch workbook or the items table. _destinationPath is
        /// overwritten on each row, so the last row's destination wins: rows with destinations A
        /// then B leave B. Calling this twice lists every path twice.
        /// </summary>
        public void GetPathList()
        {
            if (IsBatchTask)
            {
                string message = string.Empty;
                foreach (DataRow row in Pelvera.DocKIT.Core.Utilities.OpenXmlManager.GetExtractedMetadataTable(_taskSettings.BatchFile.BatchFileName, _taskSettings.BatchFile.BatchSheetName, ref message).Rows)
                {
                    _pathList.Add(row[Constants.FilePath].ToString());
                    _destinationPath = row[Constants.DestinationPath].ToString();
                }
            }
            else
            {
                foreach (DataRow row in _taskSettings.ItemsToImport.ContentTable.Rows)
                {
                    _pathList.Add(row[Constants.FilePath].ToString());
                    _destinationPath = row[Constants.DestinationPath].ToString();
                }
            }

        }

        public ICredentials Credential { get { return _credentials; } set { _credentials = value; } }

        /// <summary>
        /// SpolClaims fills only _cookies. MsOnline and AzureAD load the stored credential for the
        /// profile and build cookies through two different helper classes. Any other mode sets only
        /// _credentials and leaves _cookies as it was. Errors, including a credential that is not a
        /// NetworkCredential, are logged and leave earlier values in place.
        /// </summary>
        private async Task GetCredentialsInfo(Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode authenticationMode, string userName, string url)
        {
            try
            {
                if (authenticationMode == Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.SpolClaims)
                    _cookies = await SPOnlineClaimsContext.GetCookiesAsync(url, true);
                else if (authenticationMode == Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.MsOnline)
                {
                    _credentials = ProfileManagerBase.GetNetworkCredential(userName);
                    var _credentials1 = (NetworkCredential)_credentials;
                    var claimsHelper1 = new Pelvera.DocKIT.Utilities.RequestManagement.MsOnlineClaimsHelper(url, _credentials1.UserName, _credentials1.Password);
                    _cookies = claimsHelper1.CookieContainer;
                }
                else if (authenticationMode == Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.AzureAD)
                {
                    _credentials = ProfileManagerBase.GetNetworkCredential(userName);
                    var _credentials1 = (NetworkCredential)_credentials;
                    var claimsHelper1 = new Pelvera.Dockit.Planner.Core.SharePoint.MsOnlineClaimsHelper(url, _credentials1.UserName, _credentials1.Password);
                    _cookies = claimsHelper1.CookieContainer;
                }
                else
                    _credentials = ProfileManagerBase.GetNetworkCredential(userName);
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Exception in GetCredentialsAsync--> : {0}", e.Message);
            }
        }

        /// <summary>
        /// Returns true only when the access rules are not protected and every rule from the reader
        /// is inherited. Exceptions are logged and return the current value of has: false if
        /// reading the ACL fails, true if enumerating the rules fails.
        /// </summary>
        private bool HasInheritedAccess(bool isDirectory, string path)
        {
            bool has = false;
            bool rulesProtected = false;

            try
            {
                if (isDirectory)
                {
                    rulesProtected = System.IO.Directory.GetAccessControl(path, AccessControlSections.Access).AreAccessRulesProtected;
                }
                else
                {
                    rulesProtected = System.IO.File.GetAccessControl(path, AccessControlSections.Access).AreAccessRulesProtected;
                }
                if (rulesProtected)
                {
                    has = false;
                }
                else
                {
                    has = true;
                    foreach (System.Security.AccessControl.FileSystemAccessRule rule in this.ntfsAttrReader.GetAuthorizationRuleCollection(path))
                    {
                        if (rule.IsInherited == false)
                        {
                            has = false;
                            break;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Exception in HasInheritedAccess -->{0}", e.Message);
            }
            return has;
        }

        /// <summary>
        /// Called from worker threads, twice per file and once per folder. Invoke blocks the worker
        /// until the UI thread runs this at Background priority, so UI updates pace the scan. The
        /// "0,000" format pads small numbers: 5 shows as "0,005".
        /// </summary>
        private void Display()
        {
            this.Dispatcher.Invoke(new Action(() =>
            {
                tbTotalCount.Text = string.Format("{0}/{1}", TotalFolderNo.ToString("0,000"), TotalFileNo.ToString("0,000"));
                tbTotalSize.Text = SizeSuffix(TotalFileSize);

                tbValidCount.Text = string.Format("{0}/{1}", Total290FolderNo.ToString("0,000"), Total300FileNo.ToString("0,000"));
                tbValidSize.Text = SizeSuffix(Total300FileSize);

                tbWarningCount.Text = string.Format("{0}/{1}", TotalFolderExceedingPath.ToString("0,000"), Total290FileNo.ToString("0,000"));
                tbWarningSize.Text = SizeSuffix(Total290FileSize);

                tbErrorCount.Text = string.Format("{0}/{1}", BlockedFolderNo.ToString("0,000"), TotalFileExceedingPath.ToString("0,000"));
                tbErrorSize.Text = SizeSuffix(TotalFileExceedingPathSize);
            }), System.Windows.Threading.DispatcherPriority.Background);
        }

        /// <summary>
        /// Picks the largest unit in which the value is at least 1 and prints four decimals in the
        /// current culture. For example, 1,572,864 bytes divided by MB gives "1.5000 MB", and 0
        /// gives "0.0000 Bytes".
        /// </summary>
        private string SizeSuffix(long value)
        {
            string suffix = string.Empty;
            double readable = System.Convert.ToDouble(value);
            try
            {
                if ((readable / (GB * KB)) >= 1)
                {
                    readable = (readable / (GB * KB));
                    suffix = "TB";
                }
                else if ((readable / GB) >= 1)
                {
                    readable = (readable / GB);
                    suffix = "GB";
                }
                else if ((readable / MB) >= 1)
                {
                    readable = (readable / MB);
                    suffix = "MB";
                }
                else if ((readable / KB) >= 1)
                {
                    readable = (readable / KB);

                    suffix = "KB";
                }
                else
                {
                    suffix = "Bytes";
                }
                suffix = readable.ToString("0.0000") + " " + suffix;
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Exception in -->SizeSuffix :>{0}", e.Message);
            }
            return suffix;
        }

        /// <summary>
        /// Classifies one folder. The permission, System and Hidden checks are independent, so a
        /// single folder can be logged under ids 5, 7 and 6 together. The name checks are
        /// exclusive: a too-long name wins over an invalid character.
        /// </summary>
        private void GetDirectoriesTask(string src)
        {
            if (!CanProceed)
                return;
            DirectoryInfo subDir = new DirectoryInfo(src);
            try
            {
                // Counted before the stop check, so a folder that arrives just after a stop still
                // appears in the total but in no bucket.
                Interlocked.Increment(ref TotalFolderNo);
                Display();
                if (!CanProceed)
                    return;

                bool directory = HasInheritedAccess(true, src);
                if (!directory)
                {
                    Interlocked.Increment(ref UniquePermissionsFoldercount);
                    LogReport(5, src, "");
                }

                if ((subDir.Attributes & FileAttributes.System) == (FileAttributes.System))
                {
                    Interlocked.Increment(ref SystemFolderCount);
                    LogReport(7, subDir.FullName, "");
                }

                if ((subDir.Attributes & FileAttributes.Hidden) == FileAttributes.Hidden)
                {
                    Interlocked.Increment(ref HiddenFolderCount);
                    LogReport(6, subDir.FullName, "");
                }

                // Name is the last segment, so a 130-character name that also contains '#' is
                // logged only with id 1.
                if (subDir.Name.Length > MaxLength)
                {
                    IsPathLonger = true;
                    Interlocked.Increment(ref TotalFolderExceedingPath);
                    LogReport(1, subDir.FullName, "");
                }
                else if (subDir.Name.IndexOfAny(invalidFileNameChars) != -1)
                {
                    IsInvalidCharacterFolder = true;
                    Interlocked.Increment(ref TotalFolderExceedingPath);
                    LogReport(0, subDir.FullName, "");
                }
                else
                {
                    Interlocked.Increment(ref Total290FolderNo);
                }
            }
            catch (UnauthorizedAccessException)
            {
                Interlocked.Increment(ref UnauthorizedCount);
                LogReport(8, subDir.FullName, "");
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "getFoldersTask Directory Info Exception : {0}", e.Message);
            }
        }

        /// <summary>
        /// Classifies one file. The attribute and permission checks are independent. The bucket is
        /// chosen in this order: macro extension (id 2), then size over MaxFileSize (id 3), then
        /// invalid character (id 0, warning), then name over MaxLength (id 1), else valid.
        /// </summary>
        private void GetFilesInfo(string src)
        {
            if (!CanProceed)
                return;
            FileInfo fileInfo = new FileInfo(src);
            try
            {
                Interlocked.Increment(ref TotalFileNo);
                Display();
                if (!CanProceed)
                    return;
                if ((fileInfo.Attributes & FileAttributes.System) == (FileAttributes.System))
                {
                    Interlocked.Increment(ref SystemFolderCount);
                    LogReport(7, fileInfo.FullName, "");
                }

                if ((fileInfo.Attributes & FileAttributes.Hidden) == FileAttributes.Hidden)
                {
                    Interlocked.Increment(ref HiddenFolderCount);
                    LogReport(6, fileInfo.FullName, "");
                }

                bool directory = HasInheritedAccess(false, fileInfo.FullName);
                if (!directory)
                {
                    Interlocked.Increment(ref UniquePermissionsFoldercount);
                    LogReport(5, fileInfo.FullName, "");
                }

                // Ordinal, case-sensitive substring test on the extension: ".docm" and ".xlsm"
                // match, ".DOCM" does not. A 3 GB "report#.docm" counts only as blocked.
                if (fileInfo.Extension.Contains("docm") || fileInfo.Extension.Contains("xlsm"))
                {
                    Interlocked.Increment(ref TotalFileExceedingPath);
                    Interlocked.Add(ref TotalFileExceedingPathSize, fileInfo.Length);
                    IsBlockedFileType = true;
                    LogReport(2, fileInfo.FullName, "");
                }

                else if (fileInfo.Length > MaxFileSize)
                {
                    Interlocked.Increment(ref TotalFileExceedingPath);
                    Interlocked.Add(ref TotalFileExceedingPathSize, fileInfo.Length);
                    IsLargeSizedFile = true;
                    LogReport(3, fileInfo.FullName, "");
                }
                else if (fileInfo.Name.IndexOfAny(invalidFileNameChars) != -1)
                {
                    Interlocked.Increment(ref Total290FileNo);
                    Interlocked.Add(ref Total290FileSize, fileInfo.Length);
                    IsInvalidCharacterFolder = true;
                    LogReport(0, fileInfo.FullName, "");
                }
                else if (fileInfo.Name.Length > MaxLength)
                {
                    Interlocked.Increment(ref TotalFileExceedingPath);
                    Interlocked.Add(ref TotalFileExceedingPathSize, fileInfo.Length);
                    IsPathLonger = true;
                    LogReport(1, fileInfo.FullName, "");
                }
                else
                {
                    Interlocked.Increment(ref Total300FileNo);
                    Interlocked.Add(ref Total300FileSize, fileInfo.Length);
                }
                Display();
            }
            catch (UnauthorizedAccessException)
            {
                Interlocked.Increment(ref UnauthorizedCount);
                LogReport(8, fileInfo.FullName, "");
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Get Files Information Exception : {0}", e.Message);
            }
        }

        /// <summary>
        /// The clicked Hyperlink's Tag carries the error id, matching the ids LogReport writes. Ids
        /// 0 and 1 are titled in orange, and 2, 3, 9 and 10 in red. Other ids keep whatever colour
        /// was last set. The rows are then loaded on a pool thread.
        /// </summary>
        private void ErrorDetails(object sender, RoutedEventArgs e)
        {
            gdLookUpGrid.Visibility = Visibility.Visible;
            int errorId = int.Parse((sender as Hyperlink).Tag.ToString());
            if (errorId == 0)
            {
                tblError.Text = "Files with characters not supported in the destination";
                tblError.Foreground = new SolidColorBrush(Colors.Orange);
            }
            else if (errorId == 1)
            {
                tblError.Text = "Files with longer paths in the source";
                tblError.Foreground = new SolidColorBrush(Colors.Orange);
            }
            else if (errorId == 2)
            {
                tblError.Text = "Files with file types not supported in the destination";
                tblError.Foreground = new SolidColorBrush(Colors.Red);
            }
            else if (errorId == 3)
            {
                tblError.Text = "Files with size exceeding the permissible limit";
                tblError.Foreground = new SolidColorBrush(Colors.Red);
            }
            else if (errorId == 4)
            {
                tblError.Text = "Files wich are empty";
            }
            else if (errorId == 5)
            {
                tblError.Text = "Folders with unique permissions";
            }
            else if (errorId == 6)
            {
                tblError.Text = "Hidden folders";
            }
            else if (errorId == 7)
            {
                tblError.Text = "System folders";
            }
            else if (errorId == 8)
            {
                tblError.Text = "Folders with selected files";
            }
            else if (errorId == 9)
            {
                tblError.Text = "Sitecollection Space Quota exceeded.";
                tblError.Foreground = new SolidColorBrush(Colors.Red);
            }
            else if (errorId == 10)
            {
                tblError.Text = "Mandatory fields are not defined on the selected target list";
                tblError.Foreground = new SolidColorBrush(Colors.Red);
            }
            Task.Factory.StartNew(() =>
            {
                GetErrorDetails(errorId);
                this.Dispatcher.Invoke(new Action(() =>
                {
                    pageholder2.Height = new GridLength(0);
                }), System.Windows.Threading.DispatcherPriority.Background);
            }

            );
        }

        private void CloseErrorDetails(object sender, RoutedEventArgs e)
        {
            gdLookUpGrid.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Writes the parent path, the result path and the error id, each passed through
        /// DoubleQuotes and separated by Delimiter. Every line is flushed so that the OleDb readers
        /// see it. The lock keeps concurrent workers from interleaving lines.
        /// </summary>
        private void LogReport(int errorId, string parentPath, string resultPath)
        {
            lock (writingLock)
            {
                sw.WriteLine("{1}{0}{2}{0}{3}", new object[] { Delimiter, Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(parentPath), Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(resultPath), Pelvera.DocKIT.Utilities.Text.StringFormat.DoubleQuotes(errorId) });
                sw.Flush();
            }
        }

        /// <summary>
        /// Reads the notification file back as a table through an OleDb connection string built for
        /// it, and collects the first column of every row whose third column equals the id. The
        /// results are then bound on the UI thread.
        /// </summary>
        private void GetErrorDetails(int errorid)
        {
            try
            {
                allErrors = new ObservableCollection<NotificationItem>();

                OleDbConnection con = null;
                OleDbDataReader reader = null;
                String connectionError = string.Empty;
                // Open Connection
                con = new OleDbConnection(new StringBuilder(Pelvera.DMS.FileInfoFetcher.GenerateConnectionString(Pelvera.DMS.TaskManager.CommonUserDataPath + @"\DockitAgent\SharePoint\NotificationExportDetail.dxp", ref connectionError)).ToString());
                con.Open();

                // Execute Query
                OleDbCommand cmd = new OleDbCommand(string.Format("SELECT col0path FROM [Sheet1$] WHERE col2 = {0}", errorid), con);
                // The id is formatted straight into the filter, so only rows written by LogReport
                // with that id are returned.
                reader = cmd.ExecuteReader();

                try
                {
                    while (reader.Read())
                    {
                        var SourcePath = reader.GetString(0);
                        var DestinationPath = "";
                        NotificationItem errors = new NotificationItem(SourcePath, DestinationPath, errorid.ToString());
                        allErrors.Add(errors);
                    }
                }
                catch (Exception findException)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "GetErrorDetails Exception FilePath: {0}", findException.Message);
                }
                // Rows read before a mid-read failure are still shown. The count uses "0,000", so
                // an empty result shows "0,000".
                this.Dispatcher.Invoke(new Action(() =>
                {
                    lvErrorList.ItemsSource = allErrors;
                    lblFindCount.Text = allErrors.Count.ToString("0,000");
                }), System.Windows.Threading.DispatcherPriority.Background);
                if (reader != null)
                {
                    reader.Close();
                }
            }
            catch (Exception exc)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "GetErrorDetails Exception : {0}", exc.Message);
            }
        }

        /// <summary>
        /// Uses the connection page's mandatory fields when a page is set, otherwise this page's
        /// own list. A non-empty list sets _mandatoryFieldExists and logs each field under id 10. A
        /// stop request ends the logging early but leaves the flag set.
        /// </summary>
        private void CheckMandatoryFields()
        {
            try
            {
                if (!CanProceed)
                    return;
                if (SPconnectionPage != null)
                {
                    if (SPconnectionPage._mandatoryFields.Count > 0)
                    {
                        _mandatoryFieldExists = true;
                    }
                    else
                    {
                        _mandatoryFieldExists = false;
                    }
                    if (_mandatoryFieldExists)
                    {
                        foreach (var field in SPconnectionPage._mandatoryFields)
                        {
                            if (!CanProceed)
                                return;
                            LogReport(10, field.DisplayName, "");
                        }
                    }
                }
                else
                {
                    if (_mandatoryFields.Count > 0)
                    {
                        _mandatoryFieldExists = true;
                    }
                    else
                    {
                        _mandatoryFieldExists = false;
                    }
                    if (_mandatoryFieldExists)
                    {
                        foreach (var field in _mandatoryFields)
                        {
                            if (!CanProceed)
                                return;
                            LogReport(10, field, "");
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Getting Mandatory fields Exception : {0}", e.Message);
            }
        }

        /// <summary>
        /// Asks for batch credentials in a modal dialog against _destinationPath. Cancelling
        /// returns with CredentialsForBatchTask still false, which later makes the quota check
        /// return early.
        /// </summary>
        private void GetCredentialsInfo()
        {
            try
            {
                if (_isBatchTask)
                {
                    //Generating CredentialDialog for getting new user credential
                    CredentialDialog credentialDialog = new CredentialDialog(_destinationPath, 0, false, false);
                    credentialDialog.ShowInTaskbar = false;
                    credentialDialog.Owner = System.Windows.Application.Current.MainWindow as MainWindow;
                    credentialDialog.ShowDialog();
                    if (credentialDialog.DialogResult)
                    {
                        CredentialsForBatchTask = true;
                    }
                    else
                        return;
                    string dest = _destinationPath;
                    Credential = ProfileManagerBase.GetNetworkCredential(credentialDialog.ProfileText);
                    Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode authenticationMode;
                    // The dialog's SPAuth value maps 1 to MsOnline, 2 to AzureAD and 3 to
                    // SpolClaims; any other value maps to SpLegacy.
                    if (credentialDialog.SPAuth == 1)
                    {
                        authenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.MsOnline;
                    }
                    else if (credentialDialog.SPAuth == 2)
                    {
                        authenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.AzureAD;
                    }
                    else if (credentialDialog.SPAuth == 3)
                    {
                        authenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.SpolClaims;
                    }
                    else
                    {
                        authenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.SpLegacy;
                    }
                    // The async overload is not awaited. SpolClaims cookies may still be pending
                    // when this returns, while the other modes finish synchronously because their
                    // branches contain no await.
                    this.GetCredentialsInfo(authenticationMode, credentialDialog.ProfileText, dest);
                }
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Getting Credentials Information Exception : {0}", e.Message);
            }
        }

        /// <summary>
        /// Connects to the destination site and asks whether TotalFileSize bytes would exceed its
        /// quota. An exceedance is logged under id 9. Any failure is logged and leaves
        /// IsQuotaExceed false.
        /// </summary>
        private async Task CheckSitecollectionValidity()
        {
            double totalspace = 0;
            try
            {
                IsQuotaExceed = false;
                string destinationUrl = _destinationPath;
                string pattern = "";
                // A connection page overrides the URL, cookies and credential taken from settings
                // and from the batch dialog.
                if (SPconnectionPage != null)
                {
                    destinationUrl = SPconnectionPage._context.Web.Url;
                    _cookies = SPconnectionPage.Cookies;
                    Credential = SPconnectionPage.Credential;
                    pattern = SPconnectionPage.ListName;
                }
                if (String.IsNullOrEmpty(pattern))
                {
                    string[] parts = _destinationPath.Split('/');
                    int nbParts = parts.Count();
                    pattern = parts[nbParts - 1];
                }
                Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext claimsContext = new Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext();
                Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext siteContext;

                // For non-batch tasks the credentials come from the task's site settings. This can
                // replace cookies taken from the connection page.
                if (!IsBatchTask)
                {
                    await GetCredentialsInfo((Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)_taskSettings.Site.Authentication, _taskSettings.Site.DomainUserName, destinationUrl);
                }
                else
                {
                    if (!CredentialsForBatchTask)
                        return;
                }
                if (!CanProceed)
                    return;
                // Cookie-based context is preferred. Credential is used only when no cookies were
                // obtained.
                if (_cookies != null)
                {
                    siteContext = await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CreateContextAsync(destinationUrl, _cookies);
                }
                else
                {
                    siteContext = await claimsContext.GetCreateContextAsync(destinationUrl, Credential, "", false);
                }
                if (siteContext.Site.IsQuotaExceeded((double)TotalFileSize, out totalspace))
                {
                    IsQuotaExceed = true;
                    // The sentence is passed as the path argument so that it shows as the row text
                    // in the error list for id 9.
                    LogReport(9, "Sitecollection Space Quota exceeded. Total space in the destination sitecollection is " + totalspace.ToString() + " GB", "");
                }
                claimsContext = null;
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Getting CheckSitecollection Information Exception : {0}", e.Message);
            }
        }

        /// <summary>
        /// Runs on a pool thread. It builds a two-column table whose first row repeats the column
        /// names, then for each id from 0 to 10 adds a blank separator row followed by one row per
        /// matching notification line. It writes the table to path, updates the UI and opens the
        /// file.
        /// </summary>
        private void GenerateExcelReportTemp(string path)
        {
            Task.Run(() =>
            {
                try
                {
                    int[] errorIds = new int[] { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10 };
                    allErrors = new ObservableCollection<NotificationItem>();
                    OleDbConnection con = null;
                    OleDbDataReader reader = null;
                    DataTable reportTable = new DataTable();
                    string connectionError = string.Empty;
                    reportTable.Columns.Add("Error Type");
                    reportTable.Columns.Add("Path");
                    DataRow row = reportTable.NewRow();
                    row["Error Type"] = "Error Type";
                    row["Path"] = "Path";
                    reportTable.Rows.Add(row);
                    foreach (int errorId in errorIds)
                    {
                        try
                        {
                            row = reportTable.NewRow();
                            reportTable.Rows.Add(row);
                            NotificationItem item = null;
                            string errorType = GetErrorType(errorId);
                            // A new connection is opened for each id. A failure for one id is
                            // logged and the loop moves on to the next.
                            con = new OleDbConnection(new StringBuilder(Pelvera.DMS.FileInfoFetcher.GenerateConnectionString(string.Concat(Pelvera.DMS.TaskManager.CommonUserDataPath, @"\DockitAgent\SharePoint\NotificationExportDetail.dxp"), ref connectionError)).ToString());
                            con.Open();
                            OleDbCommand cmd = new OleDbCommand(string.Format("SELECT col0path FROM [Sheet1$] WHERE col2 = {0}", errorId), con);
                            reader = cmd.ExecuteReader();
                            try
                            {
                                while (reader.Read())
                                {
                                    var SourcePath = reader.GetString(0);
                                    var DestinationPath = "";
                                    item = new NotificationItem(SourcePath, DestinationPath, errorId.ToString());
                                    if (reportTable != null)
                                    {
                                        row = reportTable.NewRow();
                                        reportTable.Rows.Add(row);
                                        row["Error Type"] = errorType;
                                        row["Path"] = item.SourcePath;
                                        row = reportTable.NewRow();
                                    }
                                    allErrors.Add(item);
                                }
                            }
                            catch (Exception findException)
                            {
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Generate Report Exception FilePath: {0}", findException.Message);
                            }
                        }
                        catch (Exception ex)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Generate Report Exception ({0}) : {1}", new object[] { errorId.ToString(), ex.Message });
                        }
                    }
                    Pelvera.DocKIT.Core.Utilities.OpenXmlManager.Write(path, connectionError, reportTable);
                    if (reader != null)
                    {
                        reader.Close();
                    }
                    this.Dispatcher.Invoke(new Action(() =>
                    {
                        btnCancelExport.Visibility = Visibility.Collapsed;
                        btnOpenExcel.Visibility = Visibility.Visible;
                        progressbarControl.Visibility = Visibility.Collapsed;
                        // Shows the folder part of the chosen file: "C:\r\x.xlsx" gives "Report
                        // saved in C:\r.".
                        tblFinsihed.Text = "Report saved in " + path.Substring(0, path.LastIndexOf('\\')) + ".";
                    }), System.Windows.Threading.DispatcherPriority.Background);
                    if (System.IO.File.Exists(path))
                    {
                        // Opens the workbook with its associated application, but only if the
                        // write produced the file.
                        Process.Start(path);
                    }
                }
                catch (Exception exc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Generate Report Exception : {0}", exc.Message);
                }
            });
        }

        /// <summary>
        /// Exports only after validation has finished. The user picks an .xlsx file, the UI
        /// switches to its exporting state, any existing file is deleted so the writer starts
        /// fresh, and the export runs in the background.
        /// </summary>
        private void SavePathDetails(object sender, RoutedEventArgs e)
        {
            try
            {
                if (!IsValidationRunning)
                {
                    SaveFileDialog saveFileDialog = new SaveFileDialog();
                    saveFileDialog.Filter = "Excel Workbook |*.xlsx";
                    saveFileDialog.DefaultExt = ".xlsx";
                    if (saveFileDialog.ShowDialog() == true)
                    {
                        SavePath = saveFileDialog.FileName;
                    }
                    else
                    {
                        return;
                    }

                    this.Dispatcher.Invoke(new Action(() =>
                    {
                        tblFinsihed.Text = string.Empty;
                        btnOpenExcel.Visibility = Visibility.Collapsed;
                        btnCancelExport.Visibility = Visibility.Visible;
                        progressbarControl.Visibility = Visibility.Visible;
                    }), System.Windows.Threading.DispatcherPriority.Background);

                    if (System.IO.File.Exists(SavePath))
                    {
                        System.IO.File.Delete(SavePath);
                    }
                    GenerateExcelReportTemp(SavePath);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.AssemblyTitle, "Save Path Details Exception : {0}", ex.Message);
            }
        }

        private void CancelExport(object sender, RoutedEventArgs e)
        {
            CancelRequestForSave = true;
        }

        public bool CancelRequestForSave
        {
            get { return _isCancelRequestForSave; }
            set { _isCancelRequestForSave = value; }
        }

        public string SavePath
        {
            get { return _savePath; }
            set { _savePath = value; }
        }

        /// <summary>
        /// Only sets SavePath and starts no export. Cancelling falls back to Notifications.xlsx
        /// under ErrorReport in the common user data folder.
        /// </summary>
        private void btnSaveError_Click(object sender, RoutedEventArgs e)
        {
            // Configure save file dialog box

            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.Filter = "Excel Workbook |*.xlsx";
            saveFileDialog.DefaultExt = ".xlsx";

            // Show save file dialog box
            Nullable<bool> result = saveFileDialog.ShowDialog();

            // Process save file dialog box results 
            if (result == true)
            {
                SavePath = saveFileDialog.FileName;
            }
            else
            {
                string fileName = "Notifications.xlsx";
                string defaultFilePath = System.IO.Path.Combine(Product.CommonUserDataFolderPath, @"ErrorReport\" + fileName);
                SavePath = defaultFilePath;
            }
        }

        /// <summary>
        /// Same titles as ErrorDetails, used as the first column of the export. Any id outside 0 to
        /// 10 yields an empty string.
        /// </summary>
        private string GetErrorType(int errorid)
        {
            string error = string.Empty;
            if (errorid == 0)
            {
                error = "Files with characters not supported in the destination";
            }
            else if (errorid == 1)
            {
                error = "Files with longer paths in the source";
            }
            else if (errorid == 2)
            {
                error = "Files with file types not supported in the destination";
            }
            else if (errorid == 3)
            {
                error = "Files with size exceeding the permissible limit";
            }
            else if (errorid == 4)
            {
                error = "Files wich are empty";
            }
            else if (errorid == 5)
            {
                error = "Folders with unique permissions";
            }
            else if (errorid == 6)
            {
                error = "Hidden folders";
            }
            else if (errorid == 7)
            {
                error = "System folders";
            }
            else if (errorid == 8)
            {
                error = "Folders with selected files";
            }
            else if (errorid == 9)
            {
                error = "Sitecollection Space Quota exceeded.";
            }
            else if (errorid == 10)
            {
                error = "Mandatory fields are not defined on the selected target list";
            }
            return error;
        }

        /// <summary>
        /// Runs on the UI thread after the storyboards stop. It sets the bar values, picks which
        /// result panels and rows to show, closes the report writer and tells the host page that
        /// validation has ended.
        /// </summary>
        private void ShowResult()
        {
            pb1.Value = 100;
            pb3.Value = 100;
            // Both the item count and the byte total must be positive to avoid division by zero.
            // Otherwise the bars keep their current values.
            if (TotalFileNo + TotalFolderNo > 0 && TotalFileSize > 0)
            {
                // Long division happens before the cast: 7 valid items out of 9 gives 700 / 9 =
                // 77, shown as 77.
                pb2.Value = (double)((Total300FileNo + Total290FolderNo) * 100 / (TotalFileNo + TotalFolderNo));
                pb6.Value = (double)(Total300FileSize * 100 / TotalFileSize);
                pb4.Value = (double)((Total290FileNo + TotalFolderExceedingPath) * 100 / (TotalFileNo + TotalFolderNo));
                pb8.Value = (double)(Total290FileSize * 100 / TotalFileSize);
                pb5.Value = (double)((TotalFileExceedingPath + BlockedFolderNo) * 100 / (TotalFileNo + TotalFolderNo));
                pb7.Value = (double)(TotalFileExceedingPathSize * 100 / TotalFileSize);
            }
            gdSummary.Visibility = Visibility.Visible;
            gdSummaryProgress.Visibility = Visibility.Collapsed;
            // True unless the blocked, invalid-character, large-file, long-name and quota flags
            // are all set with no mandatory fields. For example, blocked files alone still show
            // this panel, with only the BFT row collapsed.
            if (!IsBlockedFileType || !IsInvalidCharacterFolder || !IsLargeSizedFile || !IsPathLonger || !IsQuotaExceed || _mandatoryFieldExists)
            {
                gdSuccess.Visibility = Visibility.Visible;
                gdSuccessProgress.Visibility = Visibility.Collapsed;
                if (IsBlockedFileType)
                    SuccessBFT = Visibility.Collapsed;
                if (IsInvalidCharacterFolder)
                    SuccessICF = Visibility.Collapsed;
                if (IsLargeSizedFile)
                    SuccessLSF = Visibility.Collapsed;
                if (IsPathLonger)
                    SuccessLFP = Visibility.Collapsed;
                if (_mandatoryFieldExists)
                    SuccessMC = Visibility.Collapsed;
                if (IsQuotaExceed)
                    SuccessSQ = Visibility.Collapsed;
            }
            else
            {
                tbSuccess.Text = "No items passed the validation.";
            }
            // IsPathLonger is set by long folder names, which are counted as warnings, and also by
            // long file names, which are counted as errors.
            if (IsInvalidCharacterFolder || IsPathLonger)
            {
                gdWarnings.Visibility = Visibility.Visible;
                gdWarningsProgress.Visibility = Visibility.Collapsed;
                if (!IsInvalidCharacterFolder)
                    WarningsICF = Visibility.Collapsed;
                if (!IsPathLonger)
                    WarningsLFP = Visibility.Collapsed;
            }
            else
            {
                tbWarnings.Text = "No warnings found.";
            }
            if (IsBlockedFileType || IsLargeSizedFile || _mandatoryFieldExists || IsQuotaExceed)
            {
                gdErrors.Visibility = Visibility.Visible;
                gdErrorsProgress.Visibility = Visibility.Collapsed;
                if (!IsBlockedFileType)
                    ErrorsBFT = Visibility.Collapsed;
                if (!IsLargeSizedFile)
                    ErrorsLSF = Visibility.Collapsed;
                if (!_mandatoryFieldExists)
                    ErrorsMC = Visibility.Collapsed;
                if (!IsQuotaExceed)
                    ErrorsSQ = Visibility.Collapsed;
            }
            else
            {
                tbErrors.Text = "No errors found.";
            }
            if (FolderMultipleTimeFound > 0)
            {
                tbFolderMultipleTimes.Text = FolderMultipleTimeFound.ToString("0,000") + " folders found multiple times";
                FolderMTFD = Visibility.Visible;
            }
            if (UniquePermissionsFoldercount > 0)
            {
                tbUniquePermissions.Text = UniquePermissionsFoldercount.ToString("0,000") + " items with unique permissions";
                UniquePermissions = Visibility.Visible;
            }
            if (SystemFolderCount > 0)
            {
                tbSystemFolders.Text = SystemFolderCount.ToString("0,000") + " system items";
                SystemFolder = Visibility.Visible;
            }
            if (HiddenFolderCount > 0)
            {
                tbHiddenFolders.Text = HiddenFolderCount.ToString("0,000") + " hidden items";
                HiddenFolder = Visibility.Visible;
            }
            if (UnauthorizedCount > 0)
            {
                tbUnauthorized.Text = UnauthorizedCount.ToString("0,000") + " items not accessible";
                UnAuthorized = Visibility.Visible;
            }
            btnRescan.Visibility = Visibility.Collapsed;
            // After this, LogReport can no longer write. The notification file is complete for the
            // error view and the export.
            sw.Close();
            stopWatch.Stop();
            _isValidationRunning = false;
            btnOpenExcel.Visibility = Visibility.Visible;
            btnStopValidation.Visibility = Visibility.Collapsed;
            // Tells whichever known page the main frame holds that validation has ended. If the
            // frame holds a Home page, the method returns after updating it.
            MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainWindow;
            if (mainWindow.mainFrame.Content is global::DMSHome.Pages.Home)
            {
                (mainWindow.mainFrame.Content as global::DMSHome.Pages.Home).IsValidationRunning = false;
                return;
            }
            if (mainWindow.mainFrame.Content is Pelvera.DocKIT.UX.View.MainPage)
            {
                (mainWindow.mainFrame.Content as Pelvera.DocKIT.UX.View.MainPage).IsValidationRunning = false;
            }
        }

        private void CollapseLookupHeader()
        {
            pageholder2.Height = new GridLength(0);
        }

        #endregion Methods
    }
}
