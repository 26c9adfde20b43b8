/*
 * Inventories a list of root folders: it counts every subfolder and file beneath each root, keeps
 * a running byte total, and shows live totals, an elapsed-time label and endlessly sweeping
 * progress bars while the scan runs. StartInventory prepares the timer, the animations, the result
 * log and the ACL reader, then hands off to InventoryProcessor, which runs GetInventory on a
 * worker thread. The worker posts counts back through NotifyDirectoryCountChanged and ends by
 * switching the UI to its finished state and closing the log. Hyperlinks tagged with a number call
 * UpdateHeader, which reads matching rows back from that same log file through OleDb. Worker
 * threads update the counters and _fileSize, and the UI thread reads them; the log writer is
 * shared, and _locker guards its row writes.
 */
using Pelvera.DocKIT;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Security.AccessControl;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Threading;
using System.Linq;

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Interaction logic for FSInventory.xaml
    /// </summary>
    public partial class FSInventory : UserControl, System.ComponentModel.INotifyPropertyChanged
    {
        ToolsPage caller;
        FSSharePointConnection _fsSharePointConnection;
        /// <summary>
        /// StartInventory disables this page's btnInventory as its first step, so this must be set
        /// before starting.
        /// </summary>
        public FSConnect _fsConnectPage;

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;



        /// <summary>
        /// Raises PropertyChanged only when at least one handler is attached, which avoids invoking
        /// a null delegate.
        /// </summary>
        void NotifyPropertyChanged(String info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(info));
            }
        }

        /// <summary>
        /// Root folders to scan, visited in list order by GetInventory. The three-argument
        /// constructor replaces this with the caller's list.
        /// </summary>
        public List<string> _pathList = new List<string>();
        /// <summary>
        /// Scan tasks started by CalculateVolumeCount. The timer tick polls them to decide when to
        /// signal _resetEvent.
        /// </summary>
        System.Collections.Generic.List<System.Threading.Tasks.Task> _tasks = new System.Collections.Generic.List<System.Threading.Tasks.Task>();
        /// <summary>
        /// Starts unsignalled. The timer tick sets it once every task in _tasks has completed, and
        /// the finishing steps reset it for the next run.
        /// </summary>
        ManualResetEvent _resetEvent = new ManualResetEvent(false);
        ObservableCollection<NotificationItem> _listOfItemsForRendering = new ObservableCollection<NotificationItem>();
        public List<string> SourceList = new List<string>();
        /// <summary>
        /// Written between the quoted column names of the log header, and passed as the first
        /// format argument of each logged row.
        /// </summary>
        string tlt = HiddenStrings.bcv.pwz();
        /// <summary>
        /// Serialises writes to _resultLogWriter so that rows from different threads are not
        /// interleaved.
        /// </summary>
        object _locker = new object();

        /// <summary>
        /// Running totals, zeroed by ResetCountVariables and added to per root while the scan runs.
        /// </summary>
        long _directoryCount;
        long _fileCount;
        long _fileSize;
        Stopwatch stopWatch;
        System.Windows.Threading.DispatcherTimer dispatcherTimer;
        /// <summary>
        /// Each animation moves a progress bar from 0 to 100 over two seconds. StartInventory adds
        /// auto-reverse and endless repetition, so the bars sweep back and forth until stopped.
        /// </summary>
        DoubleAnimation _folderDoubleAnimation = new DoubleAnimation(0.0, 100.0, TimeSpan.FromSeconds(2.0));
        DoubleAnimation _fileDoubleAnimation = new DoubleAnimation(0.0, 100.0, TimeSpan.FromSeconds(2.0));
        Storyboard _folderStoryBoard = new Storyboard();
        Storyboard _fileStoryBoard = new Storyboard();
        private Task _dirthread;
        private Task _filethread;
        /// <summary>
        /// Binary unit sizes: 1024, 1024² and 1024³ bytes. ReadUpdateFreeSize uses them to pick a
        /// display unit.
        /// </summary>
        private const double k_db = 1024;
        private const double mb = 1048576;
        private const double gb = 1073741824;
        /// <summary>
        /// Created in StartInventory. ReadIsAccessControlSame depends on it, so it must be called
        /// only after StartInventory.
        /// </summary>
        Pelvera.DMS.NTFSAttributeReader aclReader;
        /// <summary>
        /// Scratch values that ReadUpdateFreeSize overwrites on every call.
        /// </summary>
        double floatfileSize = 0;
        long freeSize = 0;
        /// <summary>
        /// Opened in StartInventory and closed by every finishing path. RefreshNotificationList
        /// later reads the same file path back as a data source.
        /// </summary>
        StreamWriter _resultLogWriter;

        /// <summary>
        /// Leaves _fsConnectPage and DataContext unset. Use the other constructor for any instance
        /// that will run StartInventory.
        /// </summary>
        public FSInventory()
        {
            InitializeComponent();
        }

        public FSInventory(List<string> pathList, ToolsPage toolsPage, FSConnect fsConnect)
        {
            InitializeComponent();
            caller = toolsPage;
            // Makes the control its own binding source, so XAML bindings resolve against this
            // instance.
            this.DataContext = this;
            _pathList = pathList;
            // Both fields now refer to the same list instance, so a change made through one is
            // visible through the other.
            SourceList = _pathList;
            _fsConnectPage = fsConnect;
        }

        /// <summary>
        /// Runs on the UI thread. It refreshes the elapsed-time label and, when scan tasks exist,
        /// checks whether all of them have finished.
        /// </summary>
        private void OnDispatcherTimerTick(object sender, EventArgs e)
        {
            try
            {
                if (stopWatch.IsRunning)
                {
                    TimeSpan ts = stopWatch.Elapsed;

                    // Milliseconds / 10 gives hundredths of a second; for example, 347 ms becomes
                    // 34.
                    string elapsedTime = String.Format(HiddenStrings.bcv.oou(), ts.Minutes, ts.Seconds, ts.Milliseconds / 10);
                    lblTimer.Text = elapsedTime;
                }

                // Returns at the first task that is still running. Only when every entry is null
                // or completed does execution reach the Set call.
                if (_tasks.Count > 0)
                {
                    foreach (var _t in _tasks)
                    {
                        try
                        {
                            if (_t != null)
                            {
                                if (!_t.IsCompleted)
                                {
                                    return;
                                }
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }

                    _resetEvent.Set();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Converts bytes to kilobytes, so 2048 bytes gives 2.0. Zero or a negative count gives 0.
        /// </summary>
        double ConvertBytesToKilobytes(long bytes)
        {
            double bts = bytes;
            return bts > 0 ? bts / k_db : 0;
        }

        /// <summary>
        /// Starts two concurrent tasks for one root: one counts files and adds their size, the
        /// other counts folders. Each task refreshes the UI when it finishes.
        /// </summary>
        private void CalculateVolumeCount(System.IO.DirectoryInfo dirInfo)
        {
            _filethread = System.Threading.Tasks.Task.Factory.StartNew(
                () =>
                {
                    // _fileSize is passed by ref so the helper can update the running size total
                    // that ReadUpdateFreeSize formats.
                    _fileCount += Pelvera.Dockit.Importing.Model.IO.File.GetFiles(dirInfo.FullName,
                        System.IO.SearchOption.AllDirectories, true, ref _fileSize).Count();
                    NotifyDirectoryCountChanged();
                });

            // Registering each task lets OnDispatcherTimerTick detect when all of them are
            // complete.
            _tasks.Add(_filethread);

            _dirthread = System.Threading.Tasks.Task.Factory.StartNew(
                () =>
                {
                    _directoryCount += Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(dirInfo.FullName, System.IO.SearchOption.AllDirectories, true).Count();
                    NotifyDirectoryCountChanged();
                });

            _tasks.Add(_dirthread);
        }


        /// <summary>
        /// Rebinds the list to SourceList, which is the same instance as _pathList after the
        /// three-argument constructor.
        /// </summary>
        void swapModes(object sender, RoutedEventArgs e)
        {
            lstInventory.ItemsSource = SourceList;
        }

        /// <summary>
        /// Sets up UI, timing, logging and animation, then starts the background scan. Failures are
        /// logged rather than thrown to the caller.
        /// </summary>
        public void StartInventory()
        {
            try
            {
                _fsConnectPage.btnInventory.IsEnabled = false;

                circularFolderProgressBar.Visibility = Visibility.Visible;
                circularFileProgressBar.Visibility = Visibility.Visible;
                lstInventory.ItemsSource = SourceList;
                dispatcherTimer = new DispatcherTimer();
                dispatcherTimer.Tick += OnDispatcherTimerTick;
                // A one-millisecond interval makes the tick run as often as the dispatcher allows,
                // which keeps the timer label current.
                dispatcherTimer.Interval = new TimeSpan(0, 0, 0, 0, 1);
                stopWatch = new Stopwatch();
                stopWatch.Start();
                dispatcherTimer.Start();
                // Auto-reverse makes each bar sweep 0→100→0, which shows activity without a real
                // percentage.
                _folderDoubleAnimation.AutoReverse = true;
                _fileDoubleAnimation.AutoReverse = true;

                aclReader = new Pelvera.DMS.NTFSAttributeReader();

                try
                {
                    string tempPath = Pelvera.DMS.TaskManager.CommonUserDataPath + HiddenStrings.bcv.qpk();
                    if (!System.IO.Directory.Exists(tempPath))
                    {
                        System.IO.Directory.CreateDirectory(tempPath);
                    }

                    // append is false, so each run overwrites the previous log. The file is
                    // written as UTF-16.
                    _resultLogWriter = new StreamWriter(Pelvera.DMS.TaskManager.CommonUserDataPath + HiddenStrings.bcv.osd(), false, Encoding.Unicode);
                    // Header row: three quoted column names separated by tlt. It is flushed at
                    // once so the file exists on disk with its header.
                    _resultLogWriter.WriteLine(StringFormat.DoubleQuotes(HiddenStrings.bcv.pgo()) + tlt + StringFormat.DoubleQuotes(HiddenStrings.bcv.oqv()) + tlt + StringFormat.DoubleQuotes(HiddenStrings.bcv.qdm()));
                    _resultLogWriter.Flush();
                }
                catch (Exception fileLogException)
                {
                    // A failure to create the log is only recorded, and setup goes on to start the
                    // animations and the scan.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qwl(), HiddenStrings.bcv.qvt(), fileLogException.Message);
                }

                // Target and property must be attached before Begin so that the storyboards know
                // which bars to animate.
                Storyboard.SetTarget(_folderDoubleAnimation, progFolderBar);
                Storyboard.SetTargetProperty(_folderDoubleAnimation,
                            new PropertyPath(ProgressBar.ValueProperty));

                Storyboard.SetTarget(_fileDoubleAnimation, progFileBar);
                Storyboard.SetTargetProperty(_fileDoubleAnimation,
                            new PropertyPath(ProgressBar.ValueProperty));

                _folderStoryBoard.RepeatBehavior = RepeatBehavior.Forever;
                _folderStoryBoard.Children.Add(_folderDoubleAnimation);
                _folderStoryBoard.Begin();

                _fileStoryBoard.RepeatBehavior = RepeatBehavior.Forever;
                _fileStoryBoard.Children.Add(_fileDoubleAnimation);
                _fileStoryBoard.Begin();

                try
                {
                    // Counters are zeroed before the worker starts, so totals never carry over
                    // from an earlier run.
                    ResetCountVariables();
                    InventoryProcessor();
                }
                catch (Exception x)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qwm(), x.Message);
                }
            }
            catch (Exception startException)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qwl(), startException.Message);
            }
        }

        /// <summary>
        /// Does not touch freeSize, which each size refresh takes from _fileSize.
        /// </summary>
        private void ResetCountVariables()
        {
            _fileCount = 0;
            _directoryCount = 0;
            _fileSize = 0;
        }

        /// <summary>
        /// Thin wrapper that lets a path string be handed to CalculateVolumeCount.
        /// </summary>
        void ReadFolderForVolumeCount(string path)
        {
            CalculateVolumeCount(new System.IO.DirectoryInfo(path));
        }

        /// <summary>
        /// Returns immediately; GetInventory runs on the thread pool so the UI stays responsive.
        /// </summary>
        void InventoryProcessor()
        {
            System.Threading.Tasks.Task.Run(() =>
            {
                try
                {
                    GetInventory();
                }
                catch (Exception x)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qwm(), x.Message);
                    // StopAndAbort touches controls directly, so after a failure it and the
                    // storyboard stops are marshalled onto the UI thread.
                    this.Dispatcher.Invoke(new Action(() =>
                    {
                        _folderStoryBoard.Stop();
                        _fileStoryBoard.Stop();
                        StopAndAbort();
                    }), DispatcherPriority.Background);
                }
            });
        }

        /// <summary>
        /// Scans roots in parallel and then blocks until the timer tick signals that all count
        /// tasks are done. The path parameter is not read.
        /// </summary>
        void ReadFolderForProcessingOld(string path)
        {
            try
            {
                System.Threading.Tasks.Task.Factory.StartNew(
                () =>
                {

                    System.Threading.Tasks.ParallelOptions parallelOptions = new System.Threading.Tasks.ParallelOptions();
                    // At most four roots are dispatched at once. Each one then starts two tasks of
                    // its own.
                    parallelOptions.MaxDegreeOfParallelism = 4;
                    System.Threading.Tasks.Parallel.ForEach(_pathList, parallelOptions,
                        dir => ReadFolderForVolumeCount(dir));

                    // Blocks this worker until OnDispatcherTimerTick sees every task in _tasks
                    // completed and sets the event.
                    _resetEvent.WaitOne();

                    _folderStoryBoard.Stop();
                    _fileStoryBoard.Stop();
                    // Runs the same finishing sequence as GetInventory, including resetting the
                    // event and clearing _tasks for a later run.
                    this.Dispatcher.Invoke(new Action(() =>
                    {
                        progFolderBar.Value = 100;
                        progFileBar.Value = 100;
                        btnOpenReport.Visibility = Visibility.Visible;
                        stopWatch.Stop();
                        _resetEvent.Reset();
                        _tasks.Clear();
                        btnGenerateReport.IsEnabled = true;
                        circularFolderProgressBar.Visibility = Visibility.Collapsed;
                        circularFileProgressBar.Visibility = Visibility.Collapsed;
                        onGoingFolderCount.Text = txtScanningFolders.Text;
                        onGoingFileCount.Text = txtScanningFiles.Text;
                        txtScanningFolders.Visibility = Visibility.Collapsed;
                        txtScanningFiles.Visibility = Visibility.Collapsed;
                        onGoingFolderCount.Visibility = Visibility.Visible;
                        onGoingFileCount.Visibility = Visibility.Visible;
                        _resultLogWriter.Close();

                    }), DispatcherPriority.Background);
                });
            }
            catch (Exception x)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qph(), x.Message);

            }
        }

        /// <summary>
        /// Returns true when the item's access rules are all inherited: inheritance is not blocked,
        /// and no rule returned by aclReader is explicit.
        /// </summary>
        bool ReadIsAccessControlSame(bool isFolder, string path)
        {
            bool	ControlIsSame	=	false;			var	hasOwnPermissions	=	false;

            try
            {
                // AreAccessRulesProtected is true when the item blocks inherited permissions,
                // which makes the result false.
                if (isFolder)
                    hasOwnPermissions = Directory.GetAccessControl(path, AccessControlSections.Access).AreAccessRulesProtected;
                else
                    hasOwnPermissions = File.GetAccessControl(path, AccessControlSections.Access).AreAccessRulesProtected;
                if (hasOwnPermissions)
                {
                    ControlIsSame = false;
                }
                else
                {
                    ControlIsSame = true;
                    // Any single explicit (non-inherited) rule is enough to make the result false;
                    // the loop stops there.
                    foreach (FileSystemAccessRule rule in aclReader.GetAuthorizationRuleCollection(path))
                    {
                        if (!rule.IsInherited)
                        {
                            ControlIsSame = false;
                            break;
                        }
                    }
                }
            }
            catch (Exception detailFetchException)
            {
                // A failure before the inheritance check gives false. A failure inside the rule
                // loop leaves the true already assigned.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qpg(), detailFetchException.Message);
            }

            return ControlIsSame;
        }

        /// <summary>
        /// Pushes the current totals onto the UI: both counts go into one text, and the formatted
        /// size goes into another.
        /// </summary>
        void NotifyDirectoryCountChanged()
        {
            // Invoke is synchronous, so the worker waits until the UI thread has applied the
            // update.
            this.Dispatcher.Invoke(new Action(() =>
            {
                txtScanningFolders.Text = string.Format(HiddenStrings.bcv.qob(), _directoryCount.ToString(HiddenStrings.bcv.ugv()), _fileCount.ToString(HiddenStrings.bcv.ugv()));
                txtScanningFiles.Text = ReadUpdateFreeSize().ToString();
            }), DispatcherPriority.Background);
        }

        /// <summary>
        /// Formats the running byte total with the largest unit it reaches. For example, 1,572,864
        /// bytes is at least mb, so it becomes 1.5 with the qcx unit text.
        /// </summary>
        string ReadUpdateFreeSize()
        {
            string fileSizeType = string.Empty;
            floatfileSize = 0;
            // freeSize takes the current running total held in _fileSize on each call.
            freeSize = _fileSize;
            // The long is turned into a double through its string form, so the divisions below are
            // floating point.
            double.TryParse((freeSize).ToString(), out floatfileSize);
            try
            {
                // 1.099511627776e12 is 1024⁴ bytes, the largest unit checked. Thresholds are
                // tested from largest to smallest, and the first match wins.
                if (floatfileSize >= 1.099511627776e12)
                {
                    floatfileSize /= 1.099511627776e12;
                    fileSizeType = HiddenStrings.bcv.qkj();
                }
                else if ((floatfileSize >= gb))
                {
                    floatfileSize /= gb;
                    fileSizeType = HiddenStrings.bcv.qcw();
                }
                else if (floatfileSize >= mb)
                {
                    floatfileSize /= mb;
                    fileSizeType = HiddenStrings.bcv.qcx();
                }
                else if (floatfileSize >= k_db)
                {
                    floatfileSize /= k_db;
                    fileSizeType = HiddenStrings.bcv.qkk();
                }
                else
                {
                    // Values below 1024 are shown as they are, with no division.
                    fileSizeType = HiddenStrings.bcv.qkl();
                }
                // Number, separator and unit text are joined. If an exception occurs before this
                // line, the bare unit text (or the empty string) is returned.
                fileSizeType = floatfileSize.ToString(HiddenStrings.bcv.qpf()) + HiddenStrings.bcv.Є() + fileSizeType;

            }
            catch (Exception S)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qkm(), S.Message);
            }

            return fileSizeType;

        }

        private void btnOpenReport_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Appends one result row of path, message and description, each quoted. The lock keeps
        /// rows from concurrent callers intact.
        /// </summary>
        void UpdateNotifiedItemCount(int errorDescription, string path, string errorMessage)
        {
            lock (_locker)
            {
                _resultLogWriter.WriteLine(HiddenStrings.bcv.qoz(), tlt, StringFormat.DoubleQuotes(path), StringFormat.DoubleQuotes(errorMessage), Pelvera.DocKIT.Utilities.Text.StringFormat.DoubleQuotes(errorDescription));
                // Each row is flushed at once so that the file on disk is current when
                // RefreshNotificationList queries it.
                _resultLogWriter.Flush();
            }
        }

        /// <summary>
        /// Reads rows for one numeric category back from the result log through OleDb and binds
        /// them to the results list along with their count.
        /// </summary>
        private void RefreshNotificationList(int errordescription)
        {
            OleDbConnection oledbConnection = null;
            OleDbDataReader reader = null;
            try
            {
                // A new collection is created on every call, so the list binding is swapped rather
                // than cleared.
                _listOfItemsForRendering = new ObservableCollection<NotificationItem>();
                string _xplicaProviderString = HiddenStrings.bcv.qaq();
                // Uses the same CommonUserDataPath + osd() path that the log writer opened, so the
                // query sees rows already flushed.
                oledbConnection = new OleDbConnection(new StringBuilder(
                    Pelvera.DMS.FileInfoFetcher.GenerateConnectionString(Pelvera.DMS.TaskManager.CommonUserDataPath + HiddenStrings.bcv.osd(), ref _xplicaProviderString)).ToString());
                oledbConnection.Open();
                // The category is an int, so only its numeric value is placed into the query text.
                OleDbCommand getRecord = new OleDbCommand(string.Format(HiddenStrings.bcv.ose(), errordescription), oledbConnection);
                reader = getRecord.ExecuteReader();
                try
                {
                    while (reader.Read())
                    {
                        string path = reader.GetString(0);
                        // Only the path column is read; each item gets an empty message, and the
                        // category becomes its description.
                        string errorMessage = "";
                        NotificationItem notifiedItem = new NotificationItem(path, errorMessage, errordescription.ToString());
                        _listOfItemsForRendering.Add(notifiedItem);
                    }

                }
                catch (Exception s)
                {
                    // If reading fails partway, the rows read so far are still displayed below.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qox(), s.Message);
                }

                // Binding happens on the UI thread because this method runs on a background task.
                this.Dispatcher.Invoke(new Action(() =>
                {
                    inventoryResults.ItemsSource = _listOfItemsForRendering;
                    txtRC.Text = _listOfItemsForRendering.Count.ToString(HiddenStrings.bcv.ugv());
                }), DispatcherPriority.Background);
                if (reader != null)
                    reader.Close();
            }
            catch (Exception x)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.bcv.qwk(), HiddenStrings.bcv.qoy(), x.Message);
            }
            finally
            {
                // The reader is closed and the connection disposed whether or not the query
                // succeeded.
                if (reader != null)
                    reader.Close();
                if (oledbConnection != null)
                    oledbConnection.Dispose();
            }

        }

        private async void btnGenerateReport_Click(object sender, RoutedEventArgs e)
        {
        }

        async Task GenerateHTMLAsync()
        {
        }

        void UpdateToExcelFile()
        {
        }

        /// <summary>
        /// Handles a category hyperlink click: it sets the header from the link's numeric Tag, then
        /// loads that category's rows in the background.
        /// </summary>
        void UpdateHeader(object sender, RoutedEventArgs e)
        {
            inventoryHeader.Visibility = Visibility.Visible;
            // Tag must hold an integer string. For example, "2" gives a red header and a query for
            // category 2.
            int errordescription = Int32.Parse((sender as Hyperlink).Tag.ToString());
            switch (errordescription)
            {
                case 0:
                    lblHeader.Text = HiddenStrings.bcv.qoi();
                    lblHeader.Foreground = Brushes.Orange;
                    break;
                case 1:
                    lblHeader.Text = HiddenStrings.bcv.qoj();
                    lblHeader.Foreground = Brushes.Orange;
                    break;
                case 2:
                    lblHeader.Text = HiddenStrings.bcv.qok();
                    lblHeader.Foreground = Brushes.Red;
                    break;
                case 3:
                    lblHeader.Text = HiddenStrings.bcv.qol();
                    lblHeader.Foreground = Brushes.Red;
                    break;
                // Cases 4 to 8 change only the text, so the header keeps whatever colour an
                // earlier click set.
                case 4:
                    lblHeader.Text = HiddenStrings.bcv.qom();
                    break;
                case 5:
                    lblHeader.Text = HiddenStrings.bcv.qon();
                    break;
                case 6:
                    lblHeader.Text = HiddenStrings.bcv.qoo();
                    break;
                case 7:
                    lblHeader.Text = HiddenStrings.bcv.qop();
                    break;
                case 8:
                    lblHeader.Text = HiddenStrings.bcv.qoq();
                    break;

                // Other numbers leave the header unchanged, but the rows for that number are still
                // queried.
                default:
                    break;
            }

            // The title row collapses only after the list has been refreshed, because both steps
            // run in order on the same task.
            Task.Factory.StartNew(() =>
            {
                this.RefreshNotificationList(errordescription);


                this.Dispatcher.Invoke(new Action(() =>
                {
                    titleRow.Height = new GridLength(0);
                }), DispatcherPriority.Background);
            });
        }

        /// <summary>
        /// Hides the header panel only; the bound results stay in place.
        /// </summary>
        private void closecausepanel(object sender, RoutedEventArgs e)
        {
            inventoryHeader.Visibility = Visibility.Collapsed;
        }

        private void btnCopysql_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Scans the roots one after another on the calling worker thread, then switches the UI to
        /// its finished state.
        /// </summary>
        void GetInventory()
        {
            foreach (string _path in _pathList)
            {
                var dirInfo = new System.IO.DirectoryInfo(_path);
                // Files are counted before folders for each root. The file call also updates
                // _fileSize through ref.
                _fileCount += Pelvera.Dockit.Importing.Model.IO.File.GetFiles(dirInfo.FullName, System.IO.SearchOption.AllDirectories, true, ref _fileSize).Count();
                _directoryCount += Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(dirInfo.FullName, System.IO.SearchOption.AllDirectories, true).Count();
                // The UI is refreshed once per root, after both counts for that root are in.
                NotifyDirectoryCountChanged();
            }

                // Finishing sequence: stop the animations, fill the bars, stop the clock, reset
                // the event, clear _tasks, enable reporting and show the final counts.
                this.Dispatcher.Invoke(new Action(() =>
                {
                    _folderStoryBoard.Stop();
                    _fileStoryBoard.Stop();
                    progFolderBar.Value = 100;
                    progFileBar.Value = 100;
                    btnOpenReport.Visibility = Visibility.Visible;
                    stopWatch.Stop();
                    _resetEvent.Reset();
                    _tasks.Clear();
                    btnGenerateReport.IsEnabled = true;
                    circularFolderProgressBar.Visibility = Visibility.Collapsed;
                    circularFileProgressBar.Visibility = Visibility.Collapsed;
                    onGoingFolderCount.Text = txtScanningFolders.Text;
                    onGoingFileCount.Text = txtScanningFiles.Text;
                    txtScanningFolders.Visibility = Visibility.Collapsed;
                    txtScanningFiles.Visibility = Visibility.Collapsed;
                    onGoingFolderCount.Visibility = Visibility.Visible;
                    onGoingFileCount.Visibility = Visibility.Visible;
                    // The log is closed here, so any row written after this point needs a new
                    // writer from StartInventory.
                    _resultLogWriter.Close();
                }), DispatcherPriority.Background);
        }

        /// <summary>
        /// The same finishing state as GetInventory, without the storyboard stops, which its caller
        /// performs. It must run on the UI thread because it sets control properties directly.
        /// </summary>
        void StopAndAbort()
        {
            progFolderBar.Value = 100;
            progFileBar.Value = 100;
            btnOpenReport.Visibility = Visibility.Visible;
            stopWatch.Stop();
            _resetEvent.Reset();
            _tasks.Clear();
            btnGenerateReport.IsEnabled = true;
            circularFolderProgressBar.Visibility = Visibility.Collapsed;
            circularFileProgressBar.Visibility = Visibility.Collapsed;
            onGoingFolderCount.Text = txtScanningFolders.Text;
            onGoingFileCount.Text = txtScanningFiles.Text;
            txtScanningFolders.Visibility = Visibility.Collapsed;
            txtScanningFiles.Visibility = Visibility.Collapsed;
            onGoingFolderCount.Visibility = Visibility.Visible;
            onGoingFileCount.Visibility = Visibility.Visible;
            _resultLogWriter.Close();
        }

        /// <summary>
        /// Setting the height to zero hides the title row; it is the same step that UpdateHeader
        /// performs inline.
        /// </summary>
        private void CollapseTitleRow()
        {
            titleRow.Height = new GridLength(0);
        }
    }
}
