/*
 * Shows one job instance's results on a WPF page. Header values come from the JobInstanceListItem
 * passed to the constructor. A Summary view holds two pie charts drawn with the
 * System.Web.UI.DataVisualization charting library and turned into images. An activity log grid is
 * read from an OLE DB database in the instance's folder. The Summary toggle drives loading:
 * checking it starts LoadStatsData on a worker task, unchecking it starts LoadActivityLog, and the
 * Loaded handler toggles it once so both start. Each loader runs at most once per page, shows a
 * thin loading row while working, and hands UI changes to the dispatcher. ActivityLogFilter
 * accepts or rejects rows according to the checked category buttons.
 */
using DMSHome.Pages;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.OleDb;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.ComponentModel;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;
using Pelvera.Dockit.AllList;
using System.Threading.Tasks;
using System.Data;
using System.Web.UI.DataVisualization.Charting;
using System.Windows.Media.Imaging;
using System.Windows.Media;
using Color = System.Drawing.Color;
using GridView = System.Windows.Controls.GridView;
using System.Windows.Data;
using System.Text;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for FSJobInstancePage.xaml
    /// </summary>
    public partial class FSJobInstancePage : Page, INotifyPropertyChanged
    {
        #region Variables

        /// <summary>
        /// Folder of this job instance. LoadActivityLog opens ActivityLog.jtrndx in it,
        /// LoadStatsData reads Activity Summaries\JobSources.xml under it, and the export button
        /// opens the folder itself in the shell.
        /// </summary>
        string fxPath = string.Empty;
        /// <summary>
        /// Folder and file counters for the job, copied from the list item and used only to build
        /// the status pie chart.
        /// </summary>
        StatisticsInformation statsInfo;
        /// <summary>
        /// Makes the chart load happen once per page instance; LoadStatsData sets it only after
        /// both charts are built.
        /// </summary>
        bool isStatsLoaded = false;
        /// <summary>
        /// Makes the activity log load happen once per page instance; LoadActivityLog sets it in
        /// its finally block, so even a failed load is not repeated.
        /// </summary>
        bool isActivityLogLoaded = false;
        Visibility _ActivityLogGenerationVisibility = Visibility.Collapsed;
        
        string _LoadingMsg = "";
        string _ErrorsCount = "";
        string _WarningCount = "";
        string _IgnoredCount = "";
        string _CompletedCount = "";
        string _JobName = "";
        string _StartTime = "";
        string _EndTime = "";
        string _JobStatus = "";
        string _ElapsedTime = "";
        string _TotalItems = string.Empty;
        string _TotalSize = string.Empty;
        string _CompletedItems = string.Empty;
        string _CompletedSize = string.Empty;
        string _IgnoredItems = string.Empty;
        string _WarningSize = string.Empty;
        string _ErrorItems = string.Empty;
        string _ErrorSize = string.Empty;
        /// <summary>
        /// Backing list for the activity log grid. LoadActivityLog creates it and then fills it row
        /// by row on the dispatcher thread.
        /// </summary>
        ObservableCollection<ActivityLogItem> activityLogItemsList;

        #endregion

        #region Constructors

        //Constructor
        public FSJobInstancePage(JobInstanceListItem details)
        {
            InitializeComponent();

            //set databinding
            DataContext = this;

            // Header values are copied as given. Each setter raises PropertyChanged, so the
            // bindings set up through DataContext show them.
            JobName = details.JobName;
            StartTime = details.StartTime;
            EndTime = details.EndTime;
            ElapsedTime = details.Elapsed;
            JobStatus = details.Status;

            // Each summary cell joins a count and a size with a slash. A SourceCount of 120 and a
            // SourceSize of "4 MB" show as "120/4 MB".
            TotalItems = (details.SourceCount + "/" + details.SourceSize);
            CompletedItems = (details.Completed + "/" + details.CompletedSize);
            ErrorItems = (details.Errors + "/" + details.ErrorSize);
            IgnoredItems = (details.Ignored + "/" + details.IgnoredSize);

            fxPath = details.ActivityLogPath;

            statsInfo = details.StatsInfo;
        }

        #endregion

        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;

        //to update property changes
        void OnPropertyChanged(string property)
        {
            // This event is also raised from worker threads, because LoadActivityLog sets the
            // count properties while running on a task.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(property));
            }
        }

        #endregion

        #region Properties

        public Visibility ActivityLogGenerationVisibility
        {
            get { return _ActivityLogGenerationVisibility; }
            set
            {
                _ActivityLogGenerationVisibility = value;
                OnPropertyChanged("ActivityLogGenerationVisibility");
            }
        }

        public string LoadingMsg
        {
            get { return _LoadingMsg; }
            set
            {
                _LoadingMsg = value;
                OnPropertyChanged("LoadingMsg");
            }
        }

        public string ErrorsCount
        {
            get { return _ErrorsCount; }
            set
            {
                _ErrorsCount = value;
                OnPropertyChanged("ErrorsCount");
            }
        }

        public string WarningCount
        {
            get { return _WarningCount; }
            set
            {
                _WarningCount = value;
                OnPropertyChanged("WarningCount");
            }
        }

        public string IgnoredCount
        {
            get { return _IgnoredCount; }
            set
            {
                _IgnoredCount = value;
                OnPropertyChanged("IgnoredCount");
            }
        }

        public string CompletedCount
        {
            get { return _CompletedCount; }
            set
            {
                _CompletedCount = value;
                OnPropertyChanged("CompletedCount");
            }
        }

        public string JobName
        {
            get { return _JobName; }
            set
            {
                _JobName = value;
                OnPropertyChanged("JobName");
            }
        }

        public string StartTime
        {
            get { return _StartTime; }
            set
            {
                _StartTime = value;
                OnPropertyChanged("StartTime");
            }
        }

        public string EndTime
        {
            get { return _EndTime; }
            set
            {
                _EndTime = value;
                OnPropertyChanged("EndTime");
            }
        }

        public string JobStatus
        {
            get { return _JobStatus; }
            set
            {
                _JobStatus = value;
                OnPropertyChanged("JobStatus");
            }
        }

        public string ElapsedTime
        {
            get { return _ElapsedTime; }
            set
            {
                _ElapsedTime = value;
                OnPropertyChanged("ElapsedTime");
            }
        }

        public string TotalItems
        {
            get { return _TotalItems; }
            set
            {
                _TotalItems = value;
                OnPropertyChanged("TotalItems");
            }
        }

        public string TotalSize
        {
            get { return _TotalSize; }
            set
            {
                _TotalSize = value;
                OnPropertyChanged("TotalSize");
            }
        }

        public string CompletedItems
        {
            get { return _CompletedItems; }
            set
            {
                _CompletedItems = value;
                OnPropertyChanged("CompletedItems");
            }
        }

        public string CompletedSize
        {
            get { return _CompletedSize; }
            set
            {
                _CompletedSize = value;
                OnPropertyChanged("CompletedSize");
            }
        }

        public string IgnoredItems
        {
            get { return _IgnoredItems; }
            set
            {
                _IgnoredItems = value;
                OnPropertyChanged("IgnoredItems");
            }
        }

        public string WarningSize
        {
            get { return _WarningSize; }
            set
            {
                _WarningSize = value;
                OnPropertyChanged("WarningSize");
            }
        }

        public string ErrorItems
        {
            get { return _ErrorItems; }
            set
            {
                _ErrorItems = value;
                OnPropertyChanged("ErrorItems");
            }
        }

        public string ErrorSize
        {
            get { return _ErrorSize; }
            set
            {
                _ErrorSize = value;
                OnPropertyChanged("ErrorSize");
            }
        }

        public ObservableCollection<ActivityLogItem> ActivityLogItems
        {
            get { return activityLogItemsList; }
            set
            {
                // Replacing the collection raises a change, so the grid binding switches to the
                // new list. Items added later notify through the collection itself.
                activityLogItemsList = value;
                OnPropertyChanged("ActivityLogItems");
            }
        }

        #endregion

        #region Events

        void JobInstanceDetailsPage_Loaded(object sender, RoutedEventArgs e)
        {
            // The grid view and header style come from resources, so both must be defined in the
            // page's resource scope or FindResource throws.
            ActivityLogListView.View = FindResource("ActivityLogGridView") as GridView;
            ActivityLogListView.Style = FindResource("LeftHeaderStyle") as Style;

            // Checking fires btnSummary_Checked, which starts the chart load. Unchecking fires
            // btnSummary_Unchecked, which starts the activity log load. Both tabs therefore begin
            // loading in the background, and the log view is left showing.
            BtnSummary.IsChecked = true;
            BtnSummary.IsChecked = false;
        }

       
        #endregion

        #region Methods

        

        /// <summary>
        /// Reads the activity log database, publishes per-status counts, and fills ActivityLogItems
        /// with the selected rows. It runs on a worker task, so every change to UI elements or the
        /// bound collection goes through Dispatcher.Invoke. The early return makes repeat calls do
        /// nothing once isActivityLogLoaded is set.
        /// </summary>
        void LoadActivityLog(bool isIgnored = true, bool isError = true, bool isWarnings = true, bool isCompleted = true)
        {
            if (isActivityLogLoaded)
            {
                return;
            }

            // Opens the ActivityLogGenerator row to 5 pixels as a loading indicator; the finally
            // block closes it to 0 again.
            Dispatcher.Invoke(new Action(delegate
            {
                ActivityLogGenerator.Height = new GridLength(5);
            }), System.Windows.Threading.DispatcherPriority.Background);

            OleDbConnection sqlConn = null;
            OleDbCommand sqlCommand = null;

            long filesCount = 0;
            long errors = 0;
            long warnings = 0;
            long ignored = 0;
            long completed = 0;
            OleDbCommand sqlCmd = null;
            OleDbDataReader reader = null;

            // Passed by reference to the connection-string builder together with the database file
            // path.
            string dbPassword = "ACTIVITY_LOG_DB_PASSWORD";
            string sqlStr = "";

            try
            {
                // The database file name is fixed relative to fxPath. A missing file or folder
                // makes Open throw, and the catch logs it.
                sqlConn = new OleDbConnection(new StringBuilder(FileInfoFetcher.GenerateConnectionString(fxPath + "\\ActivityLog.jtrndx", ref dbPassword)).ToString());
                sqlConn.Open();
                filesCount = 0;
                sqlCommand = new OleDbCommand();
                sqlCommand.Connection = sqlConn;

                #region Counts
                // The five counts ignore the method's flags and always cover the whole Entry
                // table.
                sqlCommand.CommandText = "SELECT Count([Index]) FROM Entry";
                filesCount = System.Convert.ToInt64(sqlCommand.ExecuteScalar());

                //errors
                sqlCommand.CommandText = "SELECT Count(*) FROM Entry Where Errors>0 AND Len(Status)>0";
                // An entry counts as an error only when its Errors column is positive and it has
                // some Status text. The categories can overlap: a status containing both "ignore"
                // and "warnings" with zero errors is counted in both.
                errors = System.Convert.ToInt64(sqlCommand.ExecuteScalar());

                //warnings
                sqlCommand.CommandText = "SELECT Count(*) FROM Entry Where Status Like '%warnings%' and errors = 0";
                warnings = System.Convert.ToInt64(sqlCommand.ExecuteScalar());

                //ignored
                sqlCommand.CommandText = "SELECT Count(*) FROM Entry Where Status Like '%ignore%'";
                ignored = System.Convert.ToInt64(sqlCommand.ExecuteScalar());

                //completed
                sqlCommand.CommandText = "SELECT Count(*) FROM Entry Where Status='Completed'";
                // Completed needs an exact Status match, unlike the substring tests above.
                completed = System.Convert.ToInt64(sqlCommand.ExecuteScalar());

                //Set the counts
                ErrorsCount = errors.ToString();
                WarningCount = warnings.ToString();
                IgnoredCount = ignored.ToString();
                CompletedCount = completed.ToString();
                #endregion

                string strErrors = string.Empty;
                string strIngnored = string.Empty;
                string strWarnings = string.Empty;
                string strCompleted = string.Empty;

                // Each flag chooses one WHERE fragment, using the same conditions as the matching
                // count query. A false flag leaves its fragment empty, so nothing is appended for
                // it.
                if (isError)
                {
                    strErrors = "Errors>0 AND Len(Status)>0";
                }
                else
                {
                    strErrors = "";
                }

                if (isIgnored)
                {
                    strIngnored = "Status Like '%ignore%'";
                }
                else
                {
                    strIngnored = "";
                }

                if (isWarnings)
                {
                    strWarnings = "Status Like '%warnings%' and errors = 0";
                }
                else
                {
                    strWarnings = "";
                }

                if (isCompleted)
                {
                    strCompleted = "Status='Completed'";
                }
                else
                {
                    strCompleted = "";
                }

                sqlStr = "SELECT SourceName,ActivityDate,TargetName,Status,Remarks,ActionResult,[Index] FROM Entry";
                
                // Non-empty fragments are appended in the order errors, ignored, warnings,
                // completed, each with its own " Where " prefix. With only isCompleted true, the
                // query becomes the SELECT followed by " Where Status='Completed'".
                if (!string.IsNullOrEmpty(strErrors))
                {
                    sqlStr = sqlStr + " Where " + strErrors;
                }
                if (!string.IsNullOrEmpty(strIngnored))
                {
                    sqlStr = sqlStr + " Where " + strIngnored;
                }
                if (!string.IsNullOrEmpty(strWarnings))
                {
                    sqlStr = sqlStr + " Where " + strWarnings;
                }
                if (!string.IsNullOrEmpty(strCompleted))
                {
                    sqlStr = sqlStr + " Where " + strCompleted;
                }

                sqlCmd = new OleDbCommand(sqlStr, sqlConn);
                reader = sqlCmd.ExecuteReader();

                long i = 1;

                // A fresh collection is published before any rows are read, so the grid empties
                // first and then fills as rows arrive.
                ActivityLogItems = new ObservableCollection<ActivityLogItem>();

                // Rows are read only when the count query found at least one entry. With an empty
                // table, the grid gets an empty collection.
                if ((i <= filesCount) && (filesCount > 0) && (reader != null))
                {
                    // The loop ends when the reader has no more rows.
                    while ((i) <= filesCount && reader.Read())
                    {
                        //Get Values
                        string sourceName = string.Empty;
                        string targetName = string.Empty;
                        string activityDate = string.Empty;
                        string docStatus = string.Empty;
                        string remarks = string.Empty;
                        string actionResult = string.Empty;
                        string index = string.Empty;

                        // The reader returns DBNull.Value, not null, for a database null. DBNull
                        // converts to an empty string, so null columns end up as empty text.
                        if (reader["SourceName"] != null)
                        {
                            sourceName = reader["SourceName"].ToString();
                        }
                        if (reader["TargetName"] != null)
                        {
                            targetName = reader["TargetName"].ToString();
                        }
                        if (reader["ActivityDate"] != null)
                        {
                            activityDate = reader["ActivityDate"].ToString();
                        }
                        if (reader["Status"] != null)
                        {
                            docStatus = reader["Status"].ToString();
                        }
                        if (reader["Remarks"] != null)
                        {
                            remarks = reader["Remarks"].ToString();
                        }
                        if (reader["ActionResult"] != null)
                        {
                            actionResult = reader["ActionResult"].ToString();
                        }
                        if (reader["Index"] != null)
                        {
                            index = reader["Index"].ToString();
                        }

                        ActivityLogItem detail = new ActivityLogItem();
                        detail.Source = sourceName;
                        detail.ActivityDate = activityDate;
                        detail.Target = targetName;
                        detail.Status = docStatus;
                        detail.Remarks = remarks;
                        detail.ActionResult = actionResult;
                        detail.Index = index;

                        // WPF collection views reject change notifications from other threads, so
                        // each row is added through the dispatcher. Background priority lets input
                        // and rendering run between additions.
                        Dispatcher.Invoke(new Action(delegate
                        {
                            ActivityLogItems.Add(detail);
                        }), System.Windows.Threading.DispatcherPriority.Background);
                    }
                }
            }
            catch (Exception ex)
            {
                // Rows added before a failure stay in the grid, and counts already set keep their
                // values.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.JOBINSTANCERESULTHEADER, new object[] { Constants.TABHEADING_ACTIVITYLOG, ex.Message });
            }
            finally
            {
                // The commands and reader are released before the connection is closed; the reader
                // is closed only if it is still open.
                if (sqlCommand != null)
                {
                    sqlCommand.Dispose();
                    sqlCommand = null;
                }
                if (sqlCmd != null)
                {
                    sqlCmd.Dispose();
                    sqlCmd = null;
                }
                if (reader != null)
                {
                    if (!reader.IsClosed)
                    {
                        reader.Close();
                    }
                    reader = null;
                }
                if (sqlConn != null)
                {
                    if (sqlConn.State != ConnectionState.Closed)
                    {
                        sqlConn.Close();
                    }
                    sqlConn.Dispose();
                    sqlConn = null;
                }

                Dispatcher.Invoke(new Action(delegate
                {
                    ActivityLogGenerator.Height = new GridLength(0);
                }), System.Windows.Threading.DispatcherPriority.Background);

                // The flag is set here rather than inside try, so a failed load is not retried
                // when Summary is toggled again.
                isActivityLogLoaded = true;
            }
        }

        #endregion

     
        #region ActivityLog Events

        /// <summary>
        /// Opens the job folder in the shell only when fxPath is non-empty and the directory
        /// exists; otherwise the click does nothing.
        /// </summary>
        private void btnExportToCSV_Click(object sender, RoutedEventArgs e)
        {
            if (!((String.IsNullOrEmpty(fxPath)) || (!System.IO.Directory.Exists(fxPath))))
            {
                Process.Start(fxPath);
            }
        }

        private void Refresh(object sender, RoutedEventArgs e)
        {
            // Re-runs the row filter over the items already loaded; it does not query the database
            // again.
            CollectionViewSourceRefresh();
        }

        private void cmbColFilter_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        private void contentFilterBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
        }

        private void BtnColumns_Click(object sender, RoutedEventArgs e)
        {
        }

        #endregion

        #region ImportMetadata Method

        /// <summary>
        /// Refresh makes the collection view re-evaluate every item, which runs the Filter handlers
        /// attached to the source again. Nothing happens when the resource is not a
        /// CollectionViewSource or has no view yet. A missing resource makes FindResource throw,
        /// and that is logged.
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                if ((this.FindResource("ActivityLogGridViewSource") as CollectionViewSource) == null) return;

                ICollectionView dataView = (this.FindResource("ActivityLogGridViewSource") as CollectionViewSource).View;
                if (dataView != null)
                {
                    dataView.Refresh();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_HEADING_FAILED, ex.Message);
            }
        }

        /// <summary>
        /// Decides whether one activity log row is shown by ORing the categories whose toggle
        /// buttons are checked. The result starts as rejected, so with no button checked no row is
        /// shown. Every category also requires an Index other than "0".
        /// </summary>
        private void ActivityLogFilter(object sender, FilterEventArgs e)
        {
            try
            {
                ActivityLogItem logItem = e.Item as ActivityLogItem;
                string txt = string.Empty;
                e.Accepted = false;

                txt = "";
                int actionResult = 0;
                // ActionResult text that does not parse leaves actionResult at 0.
                int.TryParse(logItem.ActionResult, out actionResult);


                // Count category: a result code from 0 to 19, no remarks, and a status not
                // starting with the ignored label. For example, "5" with empty remarks and status
                // "Completed" passes.
                if (BtnCount.IsChecked.Value)
                {
                    e.Accepted = logItem.Source.IndexOf(txt, StringComparison.OrdinalIgnoreCase) >= 0 && logItem.Index.Trim() != "0"
                      && actionResult >= 0 && string.IsNullOrEmpty(logItem.Remarks) && !logItem.Status.StartsWith(Constants.IGNORED, StringComparison.InvariantCultureIgnoreCase)
                        && actionResult < 20;
                }
                // Ignored category: any result code below 1, so 0, negative values and unparsable
                // text all pass.
                if (BtnIgnored.IsChecked.Value)
                {
                    e.Accepted = e.Accepted || (logItem.Source.IndexOf(txt, StringComparison.OrdinalIgnoreCase) >= 0 && logItem.Index.Trim() != "0" && actionResult < 1);
                }
                // Warnings category: the row has remarks and a non-negative result code.
                if (BtnWarnings.IsChecked.Value)
                {
                    e.Accepted = e.Accepted || (logItem.Source.IndexOf(txt, StringComparison.OrdinalIgnoreCase) >= 0 && logItem.Index.Trim() != "0"
                        && !string.IsNullOrEmpty(logItem.Remarks) && actionResult >= 0);
                }
                // Errors category: a status starting with the ignored or error label, or a result
                // code of 20 or more. A row with "25" and empty remarks fails the three tests
                // above and passes only here. A row can satisfy several categories at once.
                if (BtnErrors.IsChecked.Value)
                {
                    e.Accepted = e.Accepted || (logItem.Source.IndexOf(txt, StringComparison.OrdinalIgnoreCase) >= 0 && logItem.Index.Trim() != "0".ToString()
                        && (logItem.Status.StartsWith(Constants.IGNORED, StringComparison.InvariantCultureIgnoreCase)
                        || logItem.Status.StartsWith(Constants.ERROR, StringComparison.InvariantCultureIgnoreCase) || actionResult >= 20));
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as a null item or a null string field, hides the row and is
                // logged.
                e.Accepted = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_GENERATE_ACTIVITYLOG, ex.Message);
            }
        }

        #endregion

        #region Measure Properties

        /// <summary>
        /// Builds two chart images: a status pie from statsInfo and a size pie per target library
        /// from JobSources.xml. It runs on a worker task. The charts are built here, but rendering
        /// them into the Image controls happens on the dispatcher thread.
        /// </summary>
        private void LoadStatsData()
        {
            try
            {
                if (isStatsLoaded)
                {
                    return;
                }

                Dispatcher.Invoke(new Action(delegate
                {
                    ActivityLogGenerator.Height = new GridLength(5);
                }), System.Windows.Threading.DispatcherPriority.Background);

                List<ChartData> JobDetails = new List<ChartData>();

                // Each slice adds folders and files for one status. For example, 3 folders and 40
                // files processed give a slice value of 43.
                ChartData sourceData = new ChartData(Constants.SOURCE, "", statsInfo.FoldersProcessed + statsInfo.FilesProcessed, Color.DarkGreen);
                ChartData errorsData = new ChartData(Constants.ERRORS, "", statsInfo.FoldersError + statsInfo.FilesError, Color.DarkRed);
                ChartData ignoredData = new ChartData(Constants.IGNORED, "", statsInfo.FoldersIgnored + statsInfo.FilesIgnored, Color.DarkOrange);

                JobDetails.Add(sourceData);
                JobDetails.Add(errorsData);
                JobDetails.Add(ignoredData);

                Chart chart = GetChart(JobDetails, SeriesChartType.Pie, Constants.COUNT, "Status");
                chart.RenderType = RenderType.BinaryStreaming;

                Dispatcher.Invoke(new Action(delegate
                {
                    // BitmapCacheOption.OnLoad decodes the whole image during Create, so the
                    // memory stream can be disposed at the end of the using block.
                    using (Stream stream = new MemoryStream())
                    {
                        chart.SaveImage(stream, ChartImageFormat.Png);
                        BarChart.Source = BitmapFrame.Create(stream, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad);
                    }
                }), System.Windows.Threading.DispatcherPriority.Background);

                JobDetails = new List<ChartData>();

                // The library chart is built and shown even when the summary file is absent; it
                // then has no points.
                string summaryXml = Path.Combine((fxPath + "\\Activity Summaries"), "JobSources.xml");
                if (File.Exists(summaryXml))
                {
                    // Source elements are grouped by their TargetName attribute, giving one slice
                    // per target.
                    var result = from lib in XDocument.Load(summaryXml).Descendants("Source")
                                 group lib by (string)lib.Attribute("TargetName") into g
                                 select g;

                    Random rnd = new Random();

                    foreach (var jobSource in result)
                    {
                        // Red and green are random from 0 to 254 and blue is fixed at 255, so
                        // slices get blue-leaning colors that can change between runs.
                        Color color = Color.FromArgb(rnd.Next(255), rnd.Next(255), 255);
                        double SourceSize = 0.0;
                        double TargetItem = 0.0;
                        string size = string.Empty;

                        foreach (XElement source in jobSource)
                        {
                            // A missing or non-numeric Total, FolderCount or SourceSize attribute
                            // makes Parse throw. That jumps to the catch and leaves isStatsLoaded
                            // false.
                            double files = double.Parse(source.Attribute("Total").Value) + double.Parse(source.Attribute("FolderCount").Value);
                            SourceSize += files;
                            TargetItem += double.Parse(source.Attribute("SourceSize").Value);
                        }

                        // The summed SourceSize is treated as bytes and shown in KB below 1024 KB,
                        // otherwise in MB. For example, 512000 gives "500KB" and 3145728 gives
                        // "3MB". The converted number, not the byte total, becomes the slice
                        // value.
                        if ((TargetItem / 1024) < 1024)
                        {
                            TargetItem = TargetItem / 1024;
                            size = Math.Round(TargetItem, 2) + "KB";
                        }
                        else
                        {
                            TargetItem = ((TargetItem / 1024) / 1024);
                            size = Math.Round(TargetItem, 2) + "MB";
                        }

                        JobDetails.Add(new ChartData(jobSource.Key, size, TargetItem, color));
                    }
                }

                Chart LibraryBreakup = GetChart(JobDetails, SeriesChartType.Pie, Constants.UPLOADSIZE, Constants.TARGETLIBRARY);
                Dispatcher.Invoke(new Action(delegate
                {
                    using (Stream stream = new MemoryStream())
                    {
                        LibraryBreakup.SaveImage(stream, ChartImageFormat.Png);
                        PieChart.Source = BitmapFrame.Create(stream, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad);
                    }
                }), System.Windows.Threading.DispatcherPriority.Background);

                // Reached only when both charts were built, so a failure lets a later Summary
                // check try again.
                isStatsLoaded = true;

                Dispatcher.Invoke(new Action(delegate
                {
                    ActivityLogGenerator.Height = new GridLength(0);
                }), System.Windows.Threading.DispatcherPriority.Background);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_LOADSTATS, ex.Message);
            }
        }

        /// <summary>
        /// Assembles a chart from the builder methods below; a legend is added only for pies. A
        /// failure in any step is logged, and the partly configured chart is still returned, so
        /// callers never get null.
        /// </summary>
        private Chart GetChart(List<ChartData> Detail, SeriesChartType chartType, string strChartTitle, string strLegendTitle)
        {
            Chart chart = new Chart();
            try
            {
                chart.BackColor = Color.White;
                chart.Width = 500;
                chart.Titles.Add(BuildTitle(strChartTitle));

                if (chartType == SeriesChartType.Pie)
                {
                    chart.Legends.Add(GetChartLegend(strLegendTitle));
                }

                // The area and the series both take the name Constants.CHARTWINDOW. The series
                // refers to that name, which places it in this area.
                chart.ChartAreas.Add(GetChartArea(chartType));
                chart.Series.Add(GetChartSeries_(Detail, chartType));

                //to remove the palette color
                chart.Palette = ChartColorPalette.None;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_GETCHART, ex.Message);
            }
            return chart;
        }

        private Title BuildTitle(string title)
        {
            Title objTitle = new Title();
            try
            {
                objTitle.Alignment = System.Drawing.ContentAlignment.MiddleCenter;
                objTitle.Text = title;
                // An alpha of 32 gives a faint, translucent black shadow.
                objTitle.ShadowColor = Color.FromArgb(32, 0, 0, 0);
                // The size is given in pixels, not points, and the title is underlined.
                objTitle.Font = new System.Drawing.Font(Constants.HELMET, 14, System.Drawing.FontStyle.Underline, GraphicsUnit.Pixel);
                objTitle.ForeColor = Color.Black;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_BUILD_TITLE, ex.Message);
            }
            return objTitle;
        }

        private Legend GetChartLegend(string strLegendTitle)
        {
            Legend chartLegend = new Legend();
            try
            {
                chartLegend.Enabled = true;
                chartLegend.Font = new System.Drawing.Font(Constants.HELMET, 9, System.Drawing.FontStyle.Regular, GraphicsUnit.Pixel);
                chartLegend.ForeColor = Color.Black;
                chartLegend.Title = strLegendTitle;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_GETCHART_LEGEND, ex.Message);
            }
            return chartLegend;
        }

        /// <summary>
        /// Pie charts get a 3D tilt of 30 degrees. Column charts keep automatic label orientation.
        /// Any other type gets vertical X labels and a Y axis formatted as time on a seconds
        /// interval, with grid lines off.
        /// </summary>
        private ChartArea GetChartArea(SeriesChartType chartType)
        {
            ChartArea chartArea = new ChartArea();
            try
            {
                chartArea.Name = Constants.CHARTWINDOW;
                chartArea.BackColor = Color.White;
                chartArea.AxisX.IsLabelAutoFit = false;
                chartArea.AxisY.IsLabelAutoFit = false;
                chartArea.AxisX.LabelStyle.Font = new System.Drawing.Font(Constants.HELMET, 10, System.Drawing.FontStyle.Regular);
                chartArea.AxisY.LabelStyle.Font = new System.Drawing.Font(Constants.HELMET, 10, System.Drawing.FontStyle.Regular);

                if (chartType == SeriesChartType.Pie)
                {
                    chartArea.AxisX.Interval = 1;
                    ChartArea3DStyle area = new ChartArea3DStyle();
                    area.Enable3D = true;
                    area.Inclination = 30;
                    area.PointGapDepth = 20;
                    chartArea.Area3DStyle = area;
                }
                else if (chartType == SeriesChartType.Column)
                {
                    chartArea.AxisX.TextOrientation = TextOrientation.Auto;
                    chartArea.AxisX.Interval = 1;
                }
                else
                {
                    chartArea.AxisX.TextOrientation = TextOrientation.Rotated270;
                    chartArea.AxisX.MajorGrid.Enabled = false;
                    chartArea.AxisX.Interval = 1;
                    chartArea.AxisY.IntervalType = DateTimeIntervalType.Seconds;
                    chartArea.AxisY.LabelStyle.Format = Constants.CHARTDATEFORMAT;
                    chartArea.AxisY.MajorGrid.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_GETCHART_AREA, ex.Message);
            }
            return chartArea;
        }

        /// <summary>
        /// Builds the single series from the ChartData list. Palette colors are not used, so each
        /// point takes its color from its ChartData entry.
        /// </summary>
        private Series GetChartSeries_(List<ChartData> Detail, SeriesChartType chartType)
        {
            Series series = new Series();
            try
            {
                series.Name = Constants.CHARTWINDOW;
                series.IsValueShownAsLabel = false;
                series.ChartType = chartType;

                if (chartType == SeriesChartType.Pie)
                {
                    foreach (var data in Detail)
                    {
                        DataPoint dataPoint = series.Points.Add(data.Value);
                        // Only slices with a positive value get a label. A zero slice still gets a
                        // point, color and legend entry, but no text. With a Title, the label
                        // combines it with the percentage text through CHARTLABEL, so library
                        // slices show their size text such as "500KB".
                        if (data.Value > 0)
                        {
                            if (string.IsNullOrEmpty(data.Title))
                            {
                                dataPoint.Label = Constants.PERCENTAGE;
                            }
                            else
                            {
                                dataPoint.Label = string.Format(Constants.CHARTLABEL, data.Title, Constants.PERCENTAGE);
                            }
                        }
                        dataPoint.BorderColor = Color.Black;
                        dataPoint.LabelToolTip = data.Name;
                        dataPoint.LabelForeColor = Color.White;
                        dataPoint.Color = data.Color;
                        dataPoint.LegendText = data.Name;
                    }
                }
                else
                {
                    foreach (var data in Detail)
                    {
                        // For non-pie charts, the value goes on Y, the name becomes the X axis
                        // label, and the point is kept out of the legend.
                        DataPoint dataPoint = series.Points.Add(data.Value);
                        dataPoint.Label = data.Title;
                        dataPoint.SetValueY(data.Value);
                        dataPoint.AxisLabel = data.Name;
                        dataPoint.IsVisibleInLegend = false;
                        dataPoint.LabelForeColor = Color.Black;
                        dataPoint.BorderColor = Color.Black;
                        dataPoint.Color = data.Color;
                    }
                    // Custom series attributes are set by key strings taken from Constants.
                    series[Constants.POINTEVAL] = Constants.FALSE;
                    series[Constants.PIXELPOINTDEPTH] = (.6).ToString();
                }
                series.ChartArea = Constants.CHARTWINDOW;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.IMPORTMETADATA, Constants.CATCH_ADDSERIES, ex.Message);
            }
            return series;
        }

        #endregion

        /// <summary>
        /// Shows the chart panel and starts the one-time chart load on a thread-pool task, so the
        /// UI thread stays responsive.
        /// </summary>
        private void btnSummary_Checked(object sender, RoutedEventArgs e)
        {
            ChartsGrid.Visibility = Visibility.Visible;
            ActivityLogMsg.Visibility = Visibility.Collapsed;

            Task.Factory.StartNew(() =>
            {
                LoadStatsData();
            });
        }

        /// <summary>
        /// Shows the activity log panel and starts the one-time log load on a task, with all four
        /// categories enabled.
        /// </summary>
        private void btnSummary_Unchecked(object sender, RoutedEventArgs e)
        {
            ChartsGrid.Visibility = Visibility.Collapsed;
            ActivityLogMsg.Visibility = Visibility.Visible;


            Task.Factory.StartNew(() =>
            {
                LoadActivityLog(true, true, true, true);
            });
        }

        private void btnSummary_MouseEnter(object sender, MouseEventArgs e)
        {
           
        }

        private void btnSummary_MouseLeave(object sender, MouseEventArgs e)
        {
            
        }
    }
}
