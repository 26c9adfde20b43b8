/*
 * Lists the job folders under TaskManager.TasksFolderPath in lstJobCollection, grouped and sorted
 * according to cboViewBy. LoadJobTaskInstanceCollection rebuilds JobListItemCollection from every
 * subfolder. LoadJobCollection instead appends the one folder named by its argument, then applies
 * grouping and a selection. For each folder, both loaders read its settings through a chain of up
 * to three settings readers and split the string from GetNextRunAndSize into a next-run text and a
 * size. They then build a JobListItem with an image, margin and brush. The constructor binds the
 * page to itself and starts a local OWIN web host at most once per process.
 */
namespace DMSHome.Pages
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Data;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;
    using System.Timers;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Documents;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Media.Animation;
    using System.Windows.Shapes;
    using System.Windows.Threading;
    using Pelvera.DMS;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica;
    using MessageBox = System.Windows.MessageBox;
    using TaskSettings = Pelvera.Dockit.Importing.Model.TaskSettings;

    public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged
    {
        // Constants
        private const string serverURL = "http://localhost:8080";
        Regex regEx;
        ItemsPanelTemplate itemPanelTemplate;
        ItemsPanelTemplate ItemsPanelTemplate;
        ITemplateManager templateManager;
        private System.Threading.Tasks.Task _UpdateTask;
        private System.Threading.Tasks.Task _UpdateAllList;

        #region [ Events And Event Handlers ]
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises PropertyChanged for the given name. The null check covers the case where no
        /// binding has subscribed yet, since the event is then null.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
        #endregion

        #region [ Properties ]
        /// <summary>
        /// Bound from XAML through DataContext = this. Replacing the whole collection goes through
        /// this setter so the list rebinds to the new instance.
        /// </summary>
        public ObservableCollection<JobListItem> JobListItemCollection
        {
            get { return _jobListItemCollection; }
            // The name from Text.Property_JobListItemCollection must equal the bound property
            // name, or the view keeps showing the old collection after a replacement.
            set { _jobListItemCollection = value; RaisePropertyChanged(Text.Property_JobListItemCollection); }
        }

        public ObservableCollection<JobInstanceListItem> JobInstanceItemCollection
        {
            get { return _jobInstanceItemCollection; }
            // Raises the change under Text.Property_JobInstanceItemCollection. Like the job list,
            // the new collection reaches bindings only if that name matches the bound property.
            set { _jobInstanceItemCollection = value; RaisePropertyChanged(Text.Property_JobInstanceItemCollection); }
        }
        #endregion

        #region [ ITaskActivityController Interface Implementation ]
        /// <summary>
        /// Both movement checks and both moves below return true unconditionally and change no
        /// state.
        /// </summary>
        bool ITaskActivityController.CanMoveNext()
        {
            return true;
        }

        bool ITaskActivityController.CanMovePrevious()
        {
            return true;
        }


        bool ITaskActivityController.DoNext()
        {
            return true;
        }

        bool ITaskActivityController.DoPrevious()
        {
            return true;
        }

        void ITaskActivityController.SetFlagAsRead()
        {

        }

        /// <summary>
        /// Always reports zero unread items.
        /// </summary>
        int ITaskActivityController.UnreadItemCount
        {
            get { return 0; }
        }
        #endregion

        #region [ ITaskHistory Interface Implementation ]
        /// <summary>
        /// Every ITaskHistory string below returns an empty string, whatever job is selected.
        /// </summary>
        string ITaskHistory.StartTime
        {
            get
            {
                return "";
            }
        }

        string ITaskHistory.EndTime
        {
            get
            {
                return "";
            }
        }

        string ITaskHistory.ElapsedTime
        {
            get
            {
                return "";
            }
        }

        string ITaskHistory.Remarks
        {
            get
            {
                return "";
            }
        }

        string ITaskHistory.DomainUserName
        {
            get
            {
                return "";
            }
        }


        string ITaskHistory.ActivityLogPath
        {
            get
            {
                return "";
            }
        }

        /// <summary>
        /// Reads as true. The setter discards the value, so an assignment by a caller is not kept.
        /// </summary>
        bool ITaskHistory.Unread
        {
            get
            {
                return true;
            }
            set
            {
            }
        }


        /// <summary>
        /// Same pattern as Unread: the getter always returns true and the setter stores nothing.
        /// </summary>
        bool ITaskHistory.Unlock
        {
            get
            {
                return true;
            }
            set
            {
            }
        }
        #endregion

        #region [ ITask Interface Implementation ]
        /// <summary>
        /// Returns the current _selectedJobName, which starts as an empty string.
        /// </summary>
        string ITask.TaskName
        {
            get { return _selectedJobName; }
        }

        /// <summary>
        /// Text.Common_JobName is the same constant the loaders compare taskType against to give a
        /// job the IMP image and the taller top margin.
        /// </summary>
        string ITask.TaskType
        {
            get { return Text.Common_JobName; }
        }

        /// <summary>
        /// Always false, so this page always reports itself as a non-management task.
        /// </summary>
        bool ITask.IsManagementTaskType
        {
            get { return false; }
        }


        #endregion

        #region [ Fields ]

        /// <summary>
        /// Starts as an empty collection, so bindings have a source before any load runs.
        /// LoadJobTaskInstanceCollection later swaps in a fresh instance through the property.
        /// </summary>
        ObservableCollection<JobListItem> _jobListItemCollection = new ObservableCollection<JobListItem>();
        ObservableCollection<JobInstanceListItem> _jobInstanceItemCollection = new ObservableCollection<JobInstanceListItem>();

        /// <summary>
        /// Selected job Name
        /// </summary>
        string _selectedJobName = "";

        // Flag
        bool _generating = true;
        List<JobInstanceListItem> selectedJobs = new List<JobInstanceListItem>();
        List<string> filePaths = new List<string>();
        /// <summary>
        /// Passed to BindingOperations.EnableCollectionSynchronization in
        /// LoadJobTaskInstanceCollection. WPF takes this lock whenever it accesses the job
        /// collection from a thread other than its own.
        /// </summary>
        Object lockObj = new Object();
        #endregion

        public IDisposable SignalR { get; set; }

        #region [ Variables ]
        ArrayList arrayList = new ArrayList();
        #endregion

        Dictionary<Process, string> instanceConnections = new Dictionary<Process, string>();
        bool firstInstance = true;
        #region [ Constructors ]

        /// <summary>
        /// Builds the XAML tree first, then makes the page its own binding source, then starts the
        /// shared web host.
        /// </summary>
        public Home()
        {
            InitializeComponent();
            // With the page as DataContext, XAML bindings to JobListItemCollection and
            // JobInstanceItemCollection resolve against these properties.
            DataContext = this;
            StartRunningJobsFeed();
        }

        /// <summary>
        /// Static, so it holds the hosted web app for the whole process and is shared by every Home
        /// instance. Keeping the returned IDisposable here keeps the host running.
        /// </summary>
        private static IDisposable _runningJobsFeed;

        /// <summary>
        /// Hosts the running-jobs hub (DMSHub) at serverURL once, so the running jobs report to this list.
        /// </summary>
        private static void StartRunningJobsFeed()
        {
            try
            {
                // Starts the host only when none is stored. A second Home reuses the first host
                // instead of starting another at the same address.
                if (_runningJobsFeed == null)
                    _runningJobsFeed = Microsoft.Owin.Hosting.WebApp.Start<DocKITWebLibrary.SignalRStartup>(serverURL);
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. _runningJobsFeed then stays null, so the
                // next Home construction tries to start the host again.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Home", "StartRunningJobsFeed", ex.Message);
            }
        }
        #endregion

        #region [ Methods ]

        #region [ Event Handlers ]

        private void BorderTaskGrid_MouseEnter(object sender, MouseEventArgs e)
        {

        }

        private void List_Binding(object sender, MouseButtonEventArgs e)
        {
            ListViewItem container = (ListViewItem)VisualTree.GetParent(e.OriginalSource, typeof(ListViewItem));
            object selectedItem = container.Content;
        }

        void item_Loaded(object sender, RoutedEventArgs e)
        {
            object selectedItem = (sender as ListViewItem).Content;
        }
        #endregion

        #region [ Member Methods ]


        /// <summary>
        /// Appends the single job folder named jobToSelect to JobListItemCollection, updates the
        /// count label and regroups the view from cboViewBy. It then selects that job, or else the
        /// first item. The collection is not cleared first and existing entries are not checked, so
        /// loading the same name twice adds two entries.
        /// </summary>
        private void LoadJobCollection(string jobToSelect)
        {
            try
            {

                string sourceFolder = TaskManager.TasksFolderPath;
                string recentlyCreatedJob = string.Empty;
                JobListItem itemToSelect;

                if (Directory.Exists(sourceFolder))
                {
                    try
                    {
                        #region Binding job collection items.

                        string jobName = "";
                        string taskType = "";
                        string description = "";
                        string category = "";

                        // The folder is the tasks folder combined with jobToSelect, and only its
                        // Name is passed on to the settings readers.
                        DirectoryInfo directoryInfo = new DirectoryInfo(System.IO.Path.Combine(sourceFolder, jobToSelect));

                        // Starts the reader chain. Each reader is asked for the folder's task type
                        // in turn, and the first one whose type differs from
                        // Text.ImportTask_TaskType (ignoring case) supplies name, type,
                        // description and category. If all three report the import type, the third
                        // reader is used anyway.
                        TaskSettings taskSettings = new TaskSettings(directoryInfo.Name, Text.ImportTask_TaskType);

                        if (string.Equals(((Pelvera.DMS.TaskBase)taskSettings).TaskType, Text.ImportTask_TaskType, StringComparison.InvariantCultureIgnoreCase))
                        {
                            Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings1 = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(directoryInfo.Name, Text.ImportTask_TaskType);
                            // Second step of the chain, reached only because the importing reader
                            // reported the import type. Note that this reader exposes Category,
                            // not CategoryName.
                            if (string.Equals(((Pelvera.DMS.TaskBase)taskSettings1).TaskType, Text.ImportTask_TaskType, StringComparison.InvariantCultureIgnoreCase))
                            {
                                Pelvera.Dockit.AllList.Updating.Model.TaskSettings taskSettings2 = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(directoryInfo.Name, Text.ImportTask_TaskType);
                                jobName = taskSettings2.TaskName;
                                taskType = taskSettings2.TaskType;
                                description = taskSettings2.Description;
                                category = taskSettings2.CategoryName;


                            }
                            else
                            {
                                jobName = taskSettings1.TaskName;
                                taskType = taskSettings1.TaskType;
                                description = taskSettings1.Description;
                                category = taskSettings1.Category;
                            }

                        }
                        else
                        {
                            jobName = taskSettings.TaskName;
                            taskType = taskSettings.TaskType;
                            description = taskSettings.Description;
                            category = taskSettings.CategoryName;
                        }
                        // GetNextRunAndSize returns three parts joined by Text.FileSeparator: two
                        // parts that make up the next run, and a size as the last part. The +1
                        // offsets below assume the separator is a single character. A string with
                        // no separator makes IndexOf return -1, so Substring throws and the inner
                        // catch shows the message.
                        string substringValue = GetNextRunAndSize(directoryInfo.Name);
                        // The first part runs up to the first separator, and the middle part runs
                        // from after it to the last separator. Both are passed into
                        // Text.DateTimeFormat. Example with separator ';' and value "abc;de;17":
                        // IndexOf is 3, so the first part is "abc"; the middle starts at 4 with
                        // length 6-4=2, giving "de".
                        string scheduleNextRun = string.Format(Text.DateTimeFormat, substringValue.Substring(0, substringValue.IndexOf(Text.FileSeparator)), substringValue.Substring(substringValue.Substring(0, substringValue.IndexOf(Text.FileSeparator)).Length + 1, substringValue.LastIndexOf(Text.FileSeparator) - (substringValue.Substring(0, substringValue.IndexOf(Text.FileSeparator)).Length + 1)));
                        // Everything after the last separator is the raw size, for example "17" in
                        // "abc;de;17".
                        string fileSize = substringValue.Substring(substringValue.LastIndexOf(Text.FileSeparator) + 1);

                        if (Convert.ToDouble(fileSize) > 1024)
                        {
                            double fileSizeInKb = Convert.ToDouble(fileSize) / 1024;

                            if (fileSizeInKb > 1024)
                            {
                                fileSizeInKb = fileSizeInKb / 1024;

                                fileSize = Math.Round(fileSizeInKb, 3).ToString() + Text.FileSizeInGBCharacter;
                            }
                            else
                            {
                                fileSize = Math.Round(fileSizeInKb, 3).ToString() + Text.FileSizeInMBCharacter;

                            }
                        }
                        else
                        {
                            // Rounds to three decimals even in the KB case, so for example 17.25
                            // stays "17.25" followed by the KB suffix.
                            fileSize = Math.Round(Convert.ToDouble(fileSize), 3).ToString() + Text.FileSizeInKBCharacter;




                        }

                        // Steel blue is the default brush. It turns green when a file named
                        // jobName plus Text.DMSFilesExtension exists directly in the tasks folder.
                        Brush jobBrush = Brushes.SteelBlue;
                        //In order to handle jobs deleted and recreated with same as existing name.
                        if (System.IO.File.Exists(TaskManager.TasksFolderPath + Text.DOxBackSlashCharacter + jobName + Text.DMSFilesExtension))

                        {
                            jobBrush = Brushes.Green;
                        }
                        // The folder's own creation, last-write and last-access times are shown as
                        // the job's dates, formatted with the current culture.
                        JobListItem jobItem = new JobListItem(directoryInfo.Name, taskType, description, directoryInfo.CreationTime.ToString(), directoryInfo.LastWriteTime.ToString(), directoryInfo.LastAccessTime.ToString(), fileSize, scheduleNextRun, jobBrush);
                        jobItem.Category = category;
                        // Favorite is filled with Text.TST_Str only when JobListItem left it
                        // empty, which gives the Favorite grouping a value to group on.
                        if (string.IsNullOrEmpty(jobItem.Favorite))
                        {
                            jobItem.Favorite = Text.TST_Str;
                        }
                        // Picks the icon and margin by task type, and only the import type gets an
                        // 8-unit top margin. Unlike the full loader, this chain has no branch for
                        // the code-task or update types, so those jobs get no image or margin
                        // here.
                        if (taskType == Text.Common_JobName)
                        {
                            jobItem.Image = Text.IMP;
                            jobItem.Margin = new Thickness(4, 8, 4, 4);
                        }
                        else if (taskType == Text.TaskType_Export)
                        {
                            jobItem.Image = Text.EXP;
                            jobItem.Margin = new Thickness(4, 4, 4, 4);
                        }
                        else if (taskType == Text.TaskType_FileSync)
                        {
                            jobItem.Image = Text.SYC;
                            jobItem.Margin = new Thickness(4, 4, 4, 4);
                        }
                        else if (taskType == Text.TaskType_Planner)
                        {
                            jobItem.Image = Text.WFW;
                            jobItem.Margin = new Thickness(4, 4, 4, 4);
                        }
                        else if (taskType == Text.TaskType_StageProcessor)
                        {
                            jobItem.Image = Text.STP;
                            jobItem.Margin = new Thickness(4, 4, 4, 4);
                        }

                        // Added directly without the dispatcher. This method touches
                        // lstJobCollection and other controls, so it must already run on the UI
                        // thread.
                        JobListItemCollection.Add(jobItem);

                        #endregion
                    }
                    catch (Exception ex)
                    {
                        // A failure while reading this one folder is shown to the user, and the
                        // count, grouping and selection steps below still run.
                        MessageBox.Show(ex.Message);
                    }

                }
                #region  Job Count Dispaly
                // For example, with 12 items the label reads Text.Property_PlannerTaskCount, then
                // "12", then Text.ParenthesisCharacter.
                txtJobCount.Visibility = Visibility.Visible;
                txtJobCount.Text = Text.Property_PlannerTaskCount + JobListItemCollection.Count.ToString() + Text.ParenthesisCharacter;

                #endregion
                itemToSelect = null;
                // A non-blank jobToSelect selects the first item whose JobName equals it after
                // trimming, ignoring case, so " reports " matches "Reports". If nothing matches,
                // itemToSelect stays null.
                if (!string.IsNullOrEmpty(jobToSelect.Trim()))
                {
                    JobListItem listitems = JobListItemCollection.Cast<JobListItem>().Where(jobListItem => string.Equals(jobListItem.JobName, jobToSelect.Trim(), StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                    itemToSelect = listitems;

                }
                else if (itemToSelect == null && !string.IsNullOrEmpty(recentlyCreatedJob.Trim()))
                {
                    JobListItem listitems = JobListItemCollection.Cast<JobListItem>().Where(jobListItem => string.Equals(jobListItem.JobName, recentlyCreatedJob.Trim(), StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                    itemToSelect = listitems;

                }
                // The default view of ItemsSource is recreated for each new collection. Grouping
                // therefore has to be reapplied here after LoadJobTaskInstanceCollection swaps the
                // collection. Any index outside 0 to 4 leaves the view as it was.
                if (lstJobCollection != null)
                {
                    // Index 0 groups by job name through RelativeNameConverter and sorts names A
                    // to Z.
                    if (cboViewBy.SelectedIndex == 0)
                    {
                        CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(lstJobCollection.ItemsSource);
                        view.GroupDescriptions.Clear();
                        view.GroupDescriptions.Add(new PropertyGroupDescription(Text.Property_JobName, new RelativeNameConverter()));
                        view.SortDescriptions.Clear();
                        view.SortDescriptions.Add(new SortDescription(Text.Property_JobName, ListSortDirection.Ascending));

                    }
                    else if (cboViewBy.SelectedIndex == 1)
                    {
                        CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(lstJobCollection.ItemsSource);
                        view.GroupDescriptions.Clear();
                        // Index 1 groups by last-modified through RelativeDateValueConverter and
                        // clears all sorting, so items keep their insertion order inside each
                        // group.
                        view.GroupDescriptions.Add(new PropertyGroupDescription(Text.Property_LastModified, new RelativeDateValueConverter()));
                        view.SortDescriptions.Clear();
                    }
                    else if (cboViewBy.SelectedIndex == 2)
                    {
                        // Index 2 groups by category through RelativeCategoryConverter and sorts
                        // categories A to Z.
                        CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(lstJobCollection.ItemsSource);
                        view.GroupDescriptions.Clear();
                        view.GroupDescriptions.Add(new PropertyGroupDescription(Text.Property_Category, new RelativeCategoryConverter()));
                        view.SortDescriptions.Clear();
                        view.SortDescriptions.Add(new SortDescription(Text.Property_Category, ListSortDirection.Ascending));

                    }
                    else if (cboViewBy.SelectedIndex == 3)
                    {
                        // Index 3 groups on the raw Favorite value with no converter, sorted
                        // ascending.
                        CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(lstJobCollection.ItemsSource);
                        view.GroupDescriptions.Clear();
                        view.GroupDescriptions.Add(new PropertyGroupDescription(Text.Property_Favorite));
                        view.SortDescriptions.Clear();
                        view.SortDescriptions.Add(new SortDescription(Text.Property_Favorite, ListSortDirection.Ascending));

                    }
                    else if (cboViewBy.SelectedIndex == 4)
                    {
                        // Index 4 groups on task type and is the only view sorted descending.
                        CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(lstJobCollection.ItemsSource);
                        view.GroupDescriptions.Clear();
                        view.GroupDescriptions.Add(new PropertyGroupDescription(Text.Property_TaskType));
                        view.SortDescriptions.Clear();
                        view.SortDescriptions.Add(new SortDescription(Text.Property_TaskType, ListSortDirection.Descending));

                    }
                }
                // Items follows the grouped and sorted view, so Items[0] is the first job in the
                // current display order, not the first one added.
                if (itemToSelect != null)
                {
                    this.lstJobCollection.SelectedItem = itemToSelect;
                }
                else if (lstJobCollection.Items.Count > 0)
                {
                    lstJobCollection.SelectedItem = lstJobCollection.Items[0];
                }
                // Hides the progress bar that LoadJobTaskInstanceCollection shows before scanning.
                progressBarJobCollection.Visibility = Visibility.Collapsed;

            }
            catch (Exception ex)
            {
                // Any failure outside the per-folder block, including a null jobToSelect reaching
                // Trim, is logged rather than shown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Text.Common_ApplicationName, Text.ExceptionCaptionText, ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds JobListItemCollection from every subfolder of the tasks folder, newest first.
        /// Each UI change goes through Dispatcher.Invoke, which runs it on the page's UI thread and
        /// blocks the caller until it finishes. The controls are therefore touched only from that
        /// thread, whichever thread calls this method.
        /// </summary>
        private void LoadJobTaskInstanceCollection(string jobToSelect)
        {
            try
            {

                string sourceFolder = TaskManager.TasksFolderPath;
                string recentlyCreatedJob = string.Empty;
                // Assigning through the property raises PropertyChanged, so the list rebinds to
                // this empty collection before any item is added.
                JobListItemCollection = new ObservableCollection<JobListItem>();
                BindingOperations.DisableCollectionSynchronization(JobListItemCollection);
                // Registers lockObj with the new collection so WPF synchronizes its own reads of
                // the collection on that lock.
                BindingOperations.EnableCollectionSynchronization(JobListItemCollection, lockObj);

                // When the tasks folder is missing, the collection stays empty and the progress UI
                // below is never shown.
                if (Directory.Exists(sourceFolder))
                {
                    DirectoryInfo directoryInfo = new DirectoryInfo(sourceFolder);
                    // Sorted by creation time, newest first. OrderByDescending keeps folders with
                    // equal times in their GetDirectories order.
                    DirectoryInfo[] dir = directoryInfo.GetDirectories().OrderByDescending(x => x.CreationTime).ToArray();



                    // Shows the progress bar and hides the count and refresh button while folders
                    // are scanned. LoadJobCollection later restores the count and hides the bar.
                    this.Dispatcher.Invoke(() =>
                    {
                        progressBarJobCollection.Visibility = Visibility.Visible;
                        txtJobCount.Visibility = Visibility.Collapsed;
                        btnReportRefresh.Visibility = Visibility.Collapsed;
                    }, System.Windows.Threading.DispatcherPriority.Background);

                    // The first folder in the sorted array is the newest one, and its name is kept
                    // in recentlyCreatedJob.
                    if (dir.Count() > 0)
                    {
                        DirectoryInfo recentlyCreateJobFolder = dir.ElementAt(0); recentlyCreatedJob = recentlyCreateJobFolder.Name;
                    }
                    foreach (DirectoryInfo folder in dir)
                    {
                        // Each folder has its own try block, so one unreadable folder shows a
                        // message and the loop goes on with the next.
                        try
                        {
                            #region Binding job collection items.

                            string jobName = "";
                            string taskType = "";
                            string description = "";
                            string category = "";

                            // The same three-reader chain as in LoadJobCollection. The first
                            // reader whose task type is not the import type supplies the job's
                            // fields, and the third reader is the fallback.
                            TaskSettings taskSettings = new TaskSettings(folder.Name, Text.ImportTask_TaskType);

                            if (string.Equals(((Pelvera.DMS.TaskBase)taskSettings).TaskType, Text.ImportTask_TaskType, StringComparison.InvariantCultureIgnoreCase))
                            {
                                Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings1 = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(folder.Name, Text.ImportTask_TaskType);
                                if (string.Equals(((Pelvera.DMS.TaskBase)taskSettings1).TaskType, Text.ImportTask_TaskType, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    Pelvera.Dockit.AllList.Updating.Model.TaskSettings taskSettings2 = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(folder.Name, Text.ImportTask_TaskType);
                                    jobName = taskSettings2.TaskName;
                                    taskType = taskSettings2.TaskType;
                                    description = taskSettings2.Description;
                                    category = taskSettings2.CategoryName;


                                }
                                else
                                {
                                    jobName = taskSettings1.TaskName;
                                    taskType = taskSettings1.TaskType;
                                    description = taskSettings1.Description;
                                    category = taskSettings1.Category;
                                }

                            }
                            else
                            {
                                jobName = taskSettings.TaskName;
                                taskType = taskSettings.TaskType;
                                description = taskSettings.Description;
                                category = taskSettings.CategoryName;
                            }


                            // The same split as in LoadJobCollection: two next-run parts and a
                            // trailing size joined by Text.FileSeparator. "abc;de;17" yields "abc"
                            // and "de" for the format, and "17" as the size.
                            string substringValue = GetNextRunAndSize(folder.Name);
                            string scheduleNextRun = string.Format(Text.DateTimeFormat, substringValue.Substring(0, substringValue.IndexOf(Text.FileSeparator)), substringValue.Substring(substringValue.Substring(0, substringValue.IndexOf(Text.FileSeparator)).Length + 1, substringValue.LastIndexOf(Text.FileSeparator) - (substringValue.Substring(0, substringValue.IndexOf(Text.FileSeparator)).Length + 1)));
                            string fileSize = substringValue.Substring(substringValue.LastIndexOf(Text.FileSeparator) + 1);

                            // The size steps up through KB, MB and GB by dividing by 1024. For
                            // example, 5120 becomes 5 with the MB suffix, while 900 stays 900 with
                            // the KB suffix.
                            if (Convert.ToDouble(fileSize) > 1024)
                            {
                                double fileSizeInKb = Convert.ToDouble(fileSize) / 1024;

                                if (fileSizeInKb > 1024)
                                {
                                    fileSizeInKb = fileSizeInKb / 1024;

                                    fileSize = Math.Round(fileSizeInKb, 3).ToString() + Text.FileSizeInGBCharacter;
                                }
                                else
                                {
                                    fileSize = Math.Round(fileSizeInKb, 3).ToString() + Text.FileSizeInMBCharacter;

                                }
                            }
                            else
                            {
                                fileSize = Math.Round(Convert.ToDouble(fileSize), 3).ToString() + Text.FileSizeInKBCharacter;




                            }

                            // Green marks a job that has a matching file in the tasks folder;
                            // otherwise it stays steel blue.
                            Brush jobBrush = Brushes.SteelBlue;
                            //In order to handle jobs deleted and recreated with same as existing name.
                            if (System.IO.File.Exists(TaskManager.TasksFolderPath + Text.DOxBackSlashCharacter + jobName + Text.DMSFilesExtension))

                            {
                                jobBrush = Brushes.Green;
                            }

                            // The folder name, not the name from settings, is the item's first
                            // argument. The folder's timestamps stand in for the created, modified
                            // and accessed dates.
                            JobListItem jobItem = new JobListItem(folder.Name, taskType, description, folder.CreationTime.ToString(), folder.LastWriteTime.ToString(), folder.LastAccessTime.ToString(), fileSize, scheduleNextRun, jobBrush);
                            jobItem.Category = category;
                            if (string.IsNullOrEmpty(jobItem.Favorite))
                            {
                                jobItem.Favorite = Text.TST_Str;
                            }
                            // This mapping covers more types than LoadJobCollection: the update
                            // type shares the SYC icon with file sync, and code tasks get UST.
                            if (taskType == Text.Common_JobName)
                            {
                                jobItem.Image = Text.IMP;
                                jobItem.Margin = new Thickness(4, 8, 4, 4);
                            }
                            else if (taskType == Text.TaskType_Export)
                            {
                                jobItem.Image = Text.EXP;
                                jobItem.Margin = new Thickness(4, 4, 4, 4);
                            }
                            else if (taskType == Text.TaskType_FileSync || taskType == Text.Common_UpdateTaskType)
                            {
                                jobItem.Image = Text.SYC;
                                jobItem.Margin = new Thickness(4, 4, 4, 4);
                            }
                            else if (taskType == Text.TaskType_CodeTask)
                            {
                                jobItem.Image = Text.UST;
                                jobItem.Margin = new Thickness(4, 4, 4, 4);
                            }
                            else if (taskType == Text.TaskType_Planner)
                            {
                                jobItem.Image = Text.WFW;
                                jobItem.Margin = new Thickness(4, 4, 4, 4);
                            }
                            else if (taskType == Text.TaskType_StageProcessor)
                            {
                                jobItem.Image = Text.STP;
                                jobItem.Margin = new Thickness(4, 4, 4, 4);
                            }
                            // Each item is added on the UI thread at Background priority, and
                            // Invoke waits for it. This keeps each add in order with the scan, one
                            // folder at a time.
                            this.Dispatcher.Invoke((Action)(() =>
                            {
                                JobListItemCollection.Add(jobItem);

                            }), DispatcherPriority.Background);


                            #endregion
                        }
                        catch (Exception ex)
                        {
                            // The message box is raised on the thread that runs this method, not
                            // through the dispatcher.
                            MessageBox.Show(ex.Message);
                        }

                    }

                }
                this.Dispatcher.Invoke(new Action(() =>
                {

                }), DispatcherPriority.Background);

            }
            catch (Exception ex)
            {
                // Failures outside the per-folder blocks, such as listing the directories, are
                // logged under Text.DirectoryGenerateTask.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Text.Common_ApplicationName, Text.DirectoryGenerateTask, ex.Message);
            }
        }
        #endregion

        #endregion

    }

}
