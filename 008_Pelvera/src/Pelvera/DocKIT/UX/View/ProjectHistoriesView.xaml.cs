/*
 * Code-behind for a WPF page that lists job history records through the "itemCollectionViewSource"
 * resource and switches the ListView between a flat dark grid and a grid grouped by IsGroupSatus.
 * User actions (clicking a history panel, typing filter text, refreshing, navigating to a job)
 * update the page fields _jobCategory, ProjectName and _prevJobIndex and push matching state into
 * the ProjectHistoriesViewModel held in DataContext. Each action then refreshes the collection
 * view so itemCollectionViewSource_Filter re-checks every item against those fields. Refreshing or
 * loading a job cancels the current view model's three cancellation sources, installs a new view
 * model on this page and on the main page, and enumerates histories on a background task. Many
 * methods catch exceptions and log their message under a new Guid instead of rethrowing.
 */
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Core.Orchestration;
using DockitMigrator;
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for ProjectHistoriesView.xaml
    /// </summary>
    public partial class ProjectHistoriesView : Page
    {
        public ProjectHistoriesViewModel _projectHistoriesViewModel;
        /// <summary>
        /// Last job index or name chosen. Border clicks set it from JobIndex (or JobName when that
        /// is null), FilterByJobName sets it to its argument, and refreshes clear it. In the Other
        /// category it becomes the view model's filter value.
        /// </summary>
        private string _prevJobIndex = string.Empty;
        /// <summary>
        /// Drives the filter and lookups: Running limits the list to running items, and Other makes
        /// lookups match JobName instead of JobIndex.
        /// </summary>
        public JobCategory _jobCategory = JobCategory.Other;
        /// <summary>
        /// Backing field for ProjectName. When it is non-empty, the filter text is empty and the
        /// category is not Running, the filter accepts only items whose JobName equals it.
        /// </summary>
        public string _projectName = string.Empty;

        public ProjectHistoriesView()
        {
            InitializeComponent();
            // The refresh paths later replace this DataContext with freshly built view models.
            DataContext = _projectHistoriesViewModel;
        }

        #region Properties

        public string ProjectName
        {
            get { return _projectName; }
            set { _projectName = value; }
        }

        #endregion

        #region Methods


        /// <summary>
        /// Removes grouping by clearing the ListView's group styles and the resource's group
        /// descriptions. Returns early if the resource is not a CollectionViewSource.
        /// </summary>
        void DisposeCollectionGroupDescription()
        {
            try
            {
                lst.GroupStyle.Clear();
                CollectionViewSource itemCollectionViewSource = FindResource("itemCollectionViewSource") as CollectionViewSource;
                if (itemCollectionViewSource == null) { return; }
                itemCollectionViewSource.GroupDescriptions.Clear();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "DisposeCollectionGroupDescription", ex.Message);
            }
        }
        /// <summary>
        /// Clears any previous grouping first, so repeated calls do not stack duplicate group
        /// styles or descriptions. If the resource is missing, the group style is still added but
        /// no grouping description is.
        /// </summary>
        void SetCollectionGroupDescription()
        {
            try
            {
                DisposeCollectionGroupDescription();
                System.Windows.Controls.GroupStyle GStyle = new System.Windows.Controls.GroupStyle();
                GStyle.ContainerStyle = this.FindResource("GridHeaderStyle") as System.Windows.Style;
                lst.GroupStyle.Add(GStyle);
                CollectionViewSource itemCollectionViewSource = FindResource("itemCollectionViewSource") as CollectionViewSource;
                if (itemCollectionViewSource == null) { return; }
                PropertyGroupDescription groupDescription = new PropertyGroupDescription("IsGroupSatus");
                itemCollectionViewSource.GroupDescriptions.Add(groupDescription);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "SetCollectionGroupDescription", ex.Message);
            }
        }
        /// <summary>
        /// Applies the dark ListView style and dark GridView. Each is set to null first so the
        /// property really changes even when the same resource instance is assigned again.
        /// </summary>
        public void SetStyle()
        {
            try
            {
                lst.Style = null;
                lst.Style = this.FindResource("ListView_DarkStyle") as System.Windows.Style;
                lst.View = null;
                lst.View = FindResource("GridView_Dark") as GridView;
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "SetStyle", ex.Message);
            }
        }


        /// <summary>
        /// Flat presentation: dark style, then grouping removed, columns resized and the view
        /// refreshed through RefreshView.
        /// </summary>
        public void AddView()
        {
            try
            {
                SetStyle();
                RefreshView();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "AddView", ex.Message);
            }
        }


        /// <summary>
        /// Removes grouping before resizing and refreshing, so the refreshed view comes out
        /// ungrouped.
        /// </summary>
        void RefreshView()
        {
            try
            {
                DisposeCollectionGroupDescription();
                SetAllowsGridColumnWidth();
                RefreshCollectionViewSource();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "RefreshView", ex.Message);
            }
        }
        /// <summary>
        /// Runs on every size change so column widths keep tracking the list width.
        /// </summary>
        private void lst_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            //// Set ListView column width for UI
            SetAllowsGridColumnWidth();
        }

        /// <summary>
        /// Grouped presentation. It does not refresh the view itself; callers such as
        /// Border_MouseLeftButtonDown refresh afterwards.
        /// </summary>
        public void DisplayGridViewWithGroupStyle()
        {
            try
            {
                SetCollectionGroupDescription();
                SetAllowsGridColumnWidth();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "DisplayGridViewWithGroupStyle", ex.Message);
            }
        }
        /// <summary>
        /// Gives every column one eighth of the list width, whatever the column count. For example,
        /// an 800 px list gets 100 px per column. Nothing happens while ActualWidth is 0, as before
        /// first layout.
        /// </summary>
        void SetAllowsGridColumnWidth()
        {
            try
            {
                if (lst == null) { return; }
                var ActualWidth = (double)lst.ActualWidth;
                if (ActualWidth > 0)
                {
                    for (int i = 0; i < (lst.View as GridView).Columns.Count; i++)
                    {
                        (lst.View as GridView).Columns[i].Width = ActualWidth / 8;
                    }
                }
            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Forwards the selected item, which may be null, to HistoryItemMouseDoubleClickCommand.
        /// Nothing runs when DataContext is not a ProjectHistoriesViewModel.
        /// </summary>
        void lstHistories_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            try
            {
                ListView list = (ListView)sender;
                if (list != null)
                {
                    (DataContext as ProjectHistoriesViewModel)?.HistoryItemMouseDoubleClickCommand.Execute(list.SelectedItem);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "lstHistories_MouseDoubleClick", ex.Message);
            }
        }

        /// <summary>
        /// Groups the default view of the given list's ItemsSource by IsGroupSatus, replacing any
        /// existing group descriptions.
        /// </summary>
        public void GroupHistoryItems(ListView lst)
        {
            var jobhistories = (CollectionView)CollectionViewSource.GetDefaultView(lst.ItemsSource);
            var groupJob = new PropertyGroupDescription("IsGroupSatus");

            if (jobhistories != null)
            {
                jobhistories.GroupDescriptions.Clear();
                jobhistories.GroupDescriptions.Add(groupJob);
            }
        }
        /// <summary>
        /// Runs the same command as a double-click, with the current selection.
        /// </summary>
        void BtnRefresHistoriespressed_Click(object sender, RoutedEventArgs e)
        {
            if (lst != null)
            {
                (DataContext as ProjectHistoriesViewModel)?.HistoryItemMouseDoubleClickCommand.Execute(lst.SelectedItem);
            }
        }

        void CmbxJobHistoriesFilter_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }
        /// <summary>
        /// Resets the page to the unfiltered list. Clearing ProjectName stops the filter from
        /// pinning items to one job.
        /// </summary>
        void btnRefresh_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ProjectHistoriesViewModel historyVieModel;
                ProjectName = string.Empty;
                historyVieModel = this.DataContext as ProjectHistoriesViewModel;
                RefreshView();
                if (historyVieModel != null)
                {
                    // Cancels the old view model's pending work before it is replaced.
                    historyVieModel._cancellationForJobInstance.Cancel();
                    historyVieModel._cancellationForJob.Cancel();
                    historyVieModel._cancellationForJobItem.Cancel();
                    historyVieModel = new ProjectHistoriesViewModel(new ProjectHistoriesModel(), null);
                    // Clearing DataContext first detaches existing bindings before the new view
                    // model is attached.
                    this.DataContext = null;
                    this.DataContext = historyVieModel;
                    //// set DashBoardHistories to mainviewmodel for refresh history
                    var mainPage = ((System.Windows.Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage);
                    if (mainPage != null && mainPage._mainViewModel != null)
                    {
                        // Setting null first makes the main view model see a change even if the
                        // same reference were assigned.
                        mainPage._mainViewModel.ProjectHistoryVModel = null;
                        mainPage._mainViewModel.ProjectHistoryVModel = historyVieModel;
                    }
                    //// enumarate the Project History Instances   
                    historyVieModel.historyState = HistoryViewState.DefaultState;
                    historyVieModel._filterValue = string.Empty;
                    // Loads instances using the new view model's own token, since the old tokens
                    // were just cancelled.
                    historyVieModel.GetALLJobInstances(historyVieModel._cancellationForJobInstance.Token);                
                }
                // With category Default and no filter text, the filter falls through to the
                // ProjectName or accept-all branches.
                _jobCategory = JobCategory.Default;
                _prevJobIndex = string.Empty;
                // Puts the filter combo box back to its first entry, matching the category just
                // reset to Default.
                cmbxJobHistoriesFilter.SelectedIndex = 0;
                historyVieModel.JobCategory =_jobCategory;
                //// get allJob instances and Item history
                if (historyVieModel != null)
                {
                    //// (Asynchronous operation).
                    Task.Run(new Action(() =>
                    {
                        // Runs on the thread pool so enumerating all histories does not block the
                        // UI thread.
                        historyVieModel.EnumurateALLHistories();
                    }));
                }
                // Re-runs the filter against the reset fields.
                RefreshCollectionViewSource();
                /// Update Topology
                Topology.Refresh();
            }
            catch (Exception exception)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "btnRefresh_Click", exception.Message);
            }
        }

        /// <summary>
        /// Same sequence as btnRefresh_Click, except ProjectName is set to jobName. For example,
        /// with ProjectName "Alpha", empty filter text and category Default, item "alpha" is
        /// accepted and "Alpha2" is rejected.
        /// </summary>
        public void GetJobInstance(string jobName)
        {
            try
            {
                ProjectHistoriesViewModel historyVieModel;
                ProjectName = jobName;
                historyVieModel = this.DataContext as ProjectHistoriesViewModel;
                RefreshView();
                if (historyVieModel != null)
                {
                    // Stops the outgoing view model's loads before a new one takes its place.
                    historyVieModel._cancellationForJobInstance.Cancel();
                    historyVieModel._cancellationForJob.Cancel();
                    historyVieModel._cancellationForJobItem.Cancel();
                    historyVieModel = new ProjectHistoriesViewModel(new ProjectHistoriesModel(), null);
                    this.DataContext = null;
                    this.DataContext = historyVieModel;
                    //// set DashBoardHistories to mainviewmodel for refresh history
                    var mainPage = ((System.Windows.Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage);
                    if (mainPage != null && mainPage._mainViewModel != null)
                    {
                        mainPage._mainViewModel.ProjectHistoryVModel = null;
                        mainPage._mainViewModel.ProjectHistoryVModel = historyVieModel;
                    }
                    //// enumarate the Project History Instances   
                    historyVieModel.historyState = HistoryViewState.DefaultState;
                    historyVieModel._filterValue = string.Empty;
                    historyVieModel.GetALLJobInstances(historyVieModel._cancellationForJobInstance.Token);
                   
                }
                // Category Default lets the ProjectName branch of the filter apply.
                _jobCategory = JobCategory.Default;
                _prevJobIndex = string.Empty;
                cmbxJobHistoriesFilter.SelectedIndex = 0;
                historyVieModel.JobCategory = _jobCategory;
                //// get allJob instances and Item history
                if (historyVieModel != null)
                {
                    //// (Asynchronous operation).
                    Task.Run(new Action(() =>
                    {
                        // Background enumeration, as in the refresh handler.
                        historyVieModel.EnumurateALLHistories();
                    }));
                }
                RefreshCollectionViewSource();
                /// Update Topology
                Topology.Refresh();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "GetJobInstance", ex.Message);
            }
        }
        /// <summary>
        /// Keeps the selected history row visible when the selection changes.
        /// </summary>
        void lst_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (lst == null) { return; }
                if (lst.SelectedItem != null)
                {
                    lst.ScrollIntoView(lst.SelectedItem);
                }
            }
            catch (Exception exp)
            {
            }
        }

        /// <summary>
        /// Re-evaluates filtering and grouping. Does nothing if the resource is missing or its view
        /// has not been created yet.
        /// </summary>
        public void RefreshCollectionViewSource()
        {
            var itemCollectionViewSource = this.FindResource("itemCollectionViewSource") as CollectionViewSource;
            if (itemCollectionViewSource == null) { return; }
            var ICollectionview = itemCollectionViewSource.View;
            if (ICollectionview != null)
            {
                ICollectionview.Refresh();
            }
        }

        #endregion

        /// <summary>
        /// Branches are checked in order. First, filter text with a category other than Running
        /// gives a case-insensitive prefix match on JobName. Second, Running requires IsRunning
        /// plus the prefix match; empty text matches every running item, because StartsWith("") is
        /// true. Third, a set ProjectName requires an exact match. Otherwise every item is
        /// accepted. Typed text therefore overrides ProjectName: text "Mig" keeps "Migrate01"
        /// whatever ProjectName is.
        /// </summary>
        private void itemCollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
            Model.ProjectHistoriesModel item = e.Item as Model.ProjectHistoriesModel;
            if (!string.IsNullOrEmpty(tbxHistoriesFilter.Text) && _jobCategory != JobCategory.Running)
            {
                e.Accepted = item.JobName.StartsWith(this.tbxHistoriesFilter.Text, StringComparison.InvariantCultureIgnoreCase);
            }
            else if (_jobCategory == JobCategory.Running)
            {
                e.Accepted = item.IsRunning && item.JobName.StartsWith(this.tbxHistoriesFilter.Text, StringComparison.InvariantCultureIgnoreCase);
            }
            else if (!string.IsNullOrEmpty(ProjectName))
            {
                e.Accepted = item.JobName.Equals(ProjectName, StringComparison.InvariantCultureIgnoreCase);
            }
            else
            {
                e.Accepted = true;
            }
        }

        /// <summary>
        /// Handles a click on a history panel whose Tag is a jobHistoryInstance. It selects that
        /// history and switches presentation by its category: LastRun or Running gives the flat
        /// view, ByJobs gives the grouped view, and any other category sets search state.
        /// </summary>
        private void Border_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {

                Border _jobHistoryPanel = sender as Border;
                if (_jobHistoryPanel != null)
                {
                    var jobHistory = _jobHistoryPanel.Tag as jobHistoryInstance;
                    ProjectHistoriesViewModel historyVieModel = this.DataContext as ProjectHistoriesViewModel;
                    if (jobHistory != null)
                    {
                        historyVieModel.SelectedJobHistory = jobHistory;
                        _prevJobIndex = jobHistory.JobIndex;
                        // Falls back to the job name when the entry has no index.
                        if (_prevJobIndex == null)
                            _prevJobIndex = jobHistory.JobName;
                        historyVieModel.JobCategory = jobHistory.JobCategory;
                        if (jobHistory.JobCategory == JobCategory.LastRun || jobHistory.JobCategory == JobCategory.Running)
                        {
                            // LastRun maps to the default state and Running to the running state;
                            // _jobCategory mirrors this so the filter applies the Running branch.
                            historyVieModel.historyState = (jobHistory.JobCategory == JobCategory.LastRun) ? HistoryViewState.DefaultState : HistoryViewState.RunningState;
                            _jobCategory = (jobHistory.JobCategory == JobCategory.LastRun) ? JobCategory.LastRun : JobCategory.Running;
                            historyVieModel._filterValue = jobHistory.JobIndex;
                            RefreshView();
                        }
                        else if (jobHistory.JobCategory == JobCategory.ByJobs)
                        {
                            historyVieModel.historyState = HistoryViewState.GroupingState;
                            historyVieModel._filterValue = jobHistory.JobIndex;
                            _jobCategory = JobCategory.ByJobs;
                            DisplayGridViewWithGroupStyle();
                        }
                        else
                        {
                            // Any other category uses search state, filtered by the recorded index
                            // or name.
                            _jobCategory = JobCategory.Other;
                            historyVieModel.historyState = HistoryViewState.SearchState;
                            historyVieModel._filterValue = _prevJobIndex;
                        }
                        // Refreshes after every branch so the filter sees the new _jobCategory.
                        RefreshCollectionViewSource();
                    }
                }
            }
            catch (Exception exc)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "Border_MouseLeftButtonDown", exc.Message);
            }
        }
        /// <summary>
        /// Reapplies the presentation that matches the view model's state, then filters and
        /// selects. In grouping state the view model's own _filterValue is used instead of jobName.
        /// </summary>
        public void NavigateToHistoryView(string jobName)
        {
            try
            {
                ProjectHistoriesViewModel historyVieModel = this.DataContext as ProjectHistoriesViewModel;
                if (historyVieModel == null) { return; }
               
                if (historyVieModel.historyState == HistoryViewState.DefaultState 
                    || historyVieModel.historyState == HistoryViewState.RunningState
                    || historyVieModel.historyState == HistoryViewState.SearchState)
                {
                    AddView();
                    FilterByJobName(jobName);
                }
                else if (historyVieModel.historyState == HistoryViewState.GroupingState)
                {
                    SetStyle();
                    DisplayGridViewWithGroupStyle();
                    FilterByJobName(historyVieModel._filterValue);
                }

                // Outside the Other category the lookup matches JobIndex, with ?. allowing null
                // indexes; in Other it matches JobName. Both sides are trimmed, so " J1 " matches
                // "J1", but the comparison is case-sensitive.
                jobHistoryInstance jobhistory = null;
                if (_jobCategory != JobCategory.Other)
                {
                    jobhistory = historyVieModel.JobHistoryInstances.Where(a => string.Equals(a.JobIndex?.Trim(), jobName.Trim())).FirstOrDefault();
                }
                else
                {
                    jobhistory = historyVieModel.JobHistoryInstances.Where(a => string.Equals(a.JobName.Trim(), jobName.Trim())).FirstOrDefault();
                }

                if (jobhistory != null)
                {
                    historyVieModel.SelectedJobHistory = jobhistory;
                }
                else
                {
                    // With no match, the job name goes into the filter box, which refreshes
                    // through TextChanged and applies prefix filtering. The first instance is then
                    // selected.
                    tbxHistoriesFilter.Text = jobName;
                    historyVieModel.SelectedJobHistory = historyVieModel.JobHistoryInstances.FirstOrDefault();
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "NavigateToHistoryView", ex.Message);
            }
        }

        /// <summary>
        /// Outside the Other category this selects the first instance of the current category and
        /// does not use jobName for selection. In Other it selects the first instance whose trimmed
        /// JobName equals the trimmed jobName, case-sensitively.
        /// </summary>
        public void FilterByJobName(string jobName)
        {
            try
            {
                ProjectHistoriesViewModel historyVieModel = this.DataContext as ProjectHistoriesViewModel;
                if (historyVieModel != null)
                {
                    if (_jobCategory != JobCategory.Other)
                    {
                        historyVieModel.SelectedJobHistory = historyVieModel.JobHistoryInstances.Where(
                            (i) =>
                            {
                                return i.JobCategory == _jobCategory;
                            }).FirstOrDefault();
                    }
                    else
                    {
                        historyVieModel.SelectedJobHistory = historyVieModel.JobHistoryInstances.Where(
                          (i) =>
                          {
                              return i.JobName.Trim().Equals(jobName.Trim());
                          }).FirstOrDefault();
                    }
                }
                // Recorded even when DataContext is not the view model, then the view is
                // refreshed.
                _prevJobIndex = jobName;
                RefreshCollectionViewSource();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesView.xaml.cs", "FilterByJobName", ex.Message);

            }
        }

        /// <summary>
        /// Every change to the filter text re-runs the filter.
        /// </summary>
        void tbxHistoriesFilter_TextChanged(object sender, TextChangedEventArgs e)
        {
            RefreshCollectionViewSource();
        }

        /// <summary>
        /// Sets the cursor on the whole page while the pointer is over the refresh button.
        /// </summary>
        private void btnRefresh_MouseEnter(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Hand;
        }

        private void btnRefresh_MouseLeave(object sender, MouseEventArgs e)
        {
            // Restores the arrow when the pointer leaves the refresh button.
            this.Cursor = Cursors.Arrow;
        }
    }
}
