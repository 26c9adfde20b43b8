/*
 * Holds references to the page's layout elements, attaches the page's handlers to their events,
 * and builds the grouped, sorted job list. ConnectLayoutEvents must run after the element fields
 * are assigned, because it subscribes to an event on each of them. AddJobListItem fills
 * JobListItemCollection. ShowJobList then counts that collection, finds the job to select with
 * IsJobNamed, and regroups the list view through GroupJobListView according to the grouping combo
 * box. Last, it selects a job and ends the loading state by hiding the progress bar.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using Pelvera.Dockit;
using Pelvera.DMS;
using Pelvera.XPlica;

namespace DMSHome.Pages
{
    /// <summary>
    /// Interaction logic for Home.xaml
    /// </summary>
    public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged
    {
        #region Layout Elements

        /// <summary>
        /// Both view sources get the same filter handler in ConnectLayoutEvents, so one filter
        /// decides what each of them shows.
        /// </summary>
        internal CollectionViewSource firstViewSource;
        internal CollectionViewSource secondViewSource;

        /// <summary>
        /// These fields are null until they are assigned from the layout, and every access in this
        /// file dereferences them without checking, so they must be set before any method here
        /// runs.
        /// </summary>
        internal Grid rootGrid;
        internal RowDefinition tasksRow;
        internal TextBlock taskLink1;
        internal StackPanel taskPanel1;
        internal StackPanel taskPanel2;
        internal TextBlock taskLink2;
        internal StackPanel taskPanel3;
        internal StackPanel taskPanel4;
        internal TextBlock taskLink3;
        internal DockPanel contentPanel;
        internal Grid contentGrid;
        internal ColumnDefinition contentColumn;
        internal TabControl jobsTabControl;
        internal TabItem jobsTab;
        internal Grid jobsGrid;
        internal ColumnDefinition jobsListColumn;
        internal ColumnDefinition jobDetailsColumn;
        internal Button toolButton1;
        internal Button toolButton2;
        internal Button toolButton3;
        internal Image toolbarImage;
        internal GridSplitter toolbarSplitter1;
        internal Button toolButton4;
        internal GridSplitter toolbarSplitter2;
        internal Button toolButton5;
        internal Button toolButton6;
        internal Button toolButton7;
        internal Button toolButton8;
        internal GridSplitter toolbarSplitter3;
        internal Button toolButton9;
        internal Button toolButton10;
        internal Grid jobListHeaderGrid;
        internal Border jobListHeaderBorder;
        internal Button jobListMenuButton;
        internal System.Windows.Shapes.Path jobListMenuPath;
        internal TextBlock jobListTitleText;
        internal AccessText jobListAccessText;
        internal TextBlock jobCountText;
        internal ComboBox jobGroupingComboBox;
        internal ComboBoxItem jobGroupingItem1;
        internal ComboBoxItem jobGroupingItem2;
        internal ComboBoxItem jobGroupingItem3;
        internal ComboBoxItem jobGroupingItem4;
        internal TextBox jobSearchBox;
        internal Button jobSearchButton;
        internal ToggleButton jobFilterToggle;
        internal Button jobRefreshButton;
        internal ProgressBar jobProgressBar;
        internal ListView jobListView;
        internal TabItem historyTab;
        internal Grid historyGrid;
        internal TextBlock historyTitleText;
        internal ComboBox historyGroupingComboBox;
        internal ComboBoxItem historyGroupingItem1;
        internal ComboBoxItem historyGroupingItem2;
        internal TextBox historySearchBox;
        internal ToggleButton historyFilterToggle;
        internal Button historySearchButton;
        internal Button historyRefreshButton;
        internal ProgressBar historyProgressBar;
        internal ListView historyListView;
        internal Border detailsBorder;
        internal TextBlock detailsTitleText;
        internal Button detailsButton;
        internal StackPanel detailsPanel;
        internal TextBlock detailsText1;
        internal TextBlock detailsText2;
        internal TextBlock detailsText3;
        internal TextBlock detailsText4;
        internal TextBlock detailsText5;
        internal Border activityBorder;
        internal Button activityButton;
        internal ListView activityListView;
        internal TextBlock activityText;
        internal Border summaryBorder;
        internal TextBlock summaryTitleText;
        internal Button summaryButton;
        internal StackPanel summaryPanel1;
        internal GroupBox summaryGroup1;
        internal TextBlock summaryText1;
        internal GroupBox summaryGroup2;
        internal DataGrid summaryDataGrid;
        internal GroupBox summaryGroup3;
        internal TextBlock summaryText2;
        internal StackPanel summaryPanel2;
        internal TextBlock summaryText3;
        internal GroupBox summaryGroup4;
        internal TextBlock summaryText4;
        internal StackPanel summaryPanel3;
        internal TextBlock summaryText5;
        internal TextBlock summaryText6;
        internal ListView summaryList1;
        internal TextBlock summaryText7;
        internal ListView summaryList2;
        internal TextBlock summaryText8;
        internal ListView summaryList3;
        internal TextBlock summaryText9;
        internal ListView summaryList4;
        internal TextBlock summaryText10;
        internal TextBlock summaryText11;
        internal TextBlock summaryText12;
        internal TextBlock summaryText13;

        #endregion Layout Elements

        #region Layout Events

        /// <summary>
        /// Attaches the page's handlers to the layout elements.
        /// </summary>
        private void ConnectLayoutEvents()
        {
            // Every line adds a handler with +=, so running this method a second time would make
            // each handler fire twice per event; run it only once per page instance.
            Loaded += bab;
            firstViewSource.Filter += bcf;
            secondViewSource.Filter += bcf;

            // Both task links share one pair of hover handlers and differ only in their MouseDown
            // handler, while the third link gets a MouseDown handler alone.
            taskLink1.MouseEnter += bbo;
            taskLink1.MouseLeave += wSCOk;
            taskLink1.MouseDown += bbp;
            taskLink2.MouseEnter += bbo;
            taskLink2.MouseLeave += wSCOk;
            taskLink2.MouseDown += bbt;
            taskLink3.MouseDown += bbq;

            jobsTabControl.KeyDown += MCnzq;
            jobsTabControl.SelectionChanged += bbw;

            // bat and bau are attached to all ten toolbar buttons and to several header controls,
            // so any change to them changes hover behavior across the whole page.
            toolButton1.Click += bbi;
            toolButton1.MouseEnter += bat;
            toolButton1.MouseLeave += bau;
            toolButton2.Click += DLdly;
            toolButton2.MouseEnter += bat;
            toolButton2.MouseLeave += bau;
            toolButton3.Click += bag;
            toolButton3.MouseEnter += bat;
            toolButton3.MouseLeave += bau;
            toolButton4.MouseEnter += bat;
            toolButton4.MouseLeave += bau;
            toolButton4.Click += iBneqZ;
            toolButton5.MouseEnter += bat;
            toolButton5.MouseLeave += bau;
            toolButton5.Click += bcb;
            toolButton6.MouseEnter += bat;
            toolButton6.MouseLeave += bau;
            toolButton6.Click += bbc;
            toolButton7.MouseEnter += bat;
            toolButton7.MouseLeave += bau;
            toolButton7.Click += bcc;
            toolButton8.MouseEnter += bat;
            toolButton8.MouseLeave += bau;
            toolButton8.Click += XNuXlZ;
            toolButton9.MouseEnter += bat;
            toolButton9.MouseLeave += bau;
            toolButton9.Click += bas;
            toolButton10.MouseEnter += bat;
            toolButton10.MouseLeave += bau;
            toolButton10.Click += SRbk3;

            jobListHeaderBorder.MouseEnter += bat;
            jobListHeaderBorder.MouseLeave += bau;
            jobListMenuButton.Click += bbl;
            jobListMenuButton.MouseEnter += bat;
            jobListMenuButton.MouseLeave += bau;
            jobListMenuButton.Loaded += J2IGI;

            // The job search box reacts both to each text change and to key presses, so typing and
            // pressing a key can each trigger work.
            jobGroupingComboBox.SelectionChanged += LrneFZ;
            jobSearchBox.TextChanged += pd09rZ;
            jobSearchBox.KeyDown += bax;
            jobSearchButton.Click += bbx;
            jobSearchButton.MouseEnter += bat;
            jobSearchButton.MouseLeave += bau;
            jobFilterToggle.Checked += bba;
            jobFilterToggle.Unchecked += bbb;
            jobFilterToggle.MouseEnter += bat;
            jobFilterToggle.MouseLeave += bau;
            // The job and history refresh buttons both call Ol4bD, so that one handler has to
            // serve both tabs.
            jobRefreshButton.Click += Ol4bD;
            jobRefreshButton.MouseEnter += bat;
            jobRefreshButton.MouseLeave += bau;
            // Only the job list reports selection changes; the wheel, resize and right-click
            // handlers below are shared with the history list.
            jobListView.SelectionChanged += baq;
            jobListView.PreviewMouseWheel += baz;
            jobListView.SizeChanged += Q7hZiZ;
            jobListView.MouseRightButtonUp += TBZ7vZ;

            historyGroupingComboBox.SelectionChanged += kG2afZ;
            historySearchBox.TextChanged += bav;
            historySearchBox.KeyDown += SeenUZ;
            historyFilterToggle.Checked += bci;
            historyFilterToggle.Unchecked += OY0vMZ;
            historyFilterToggle.MouseEnter += bat;
            historyFilterToggle.MouseLeave += bau;
            historySearchButton.Click += bbm;
            historySearchButton.MouseEnter += bat;
            historySearchButton.MouseLeave += bau;
            historyRefreshButton.Click += Ol4bD;
            historyRefreshButton.MouseEnter += bat;
            historyRefreshButton.MouseLeave += bau;
            // The history list reuses the job list's wheel, resize and right-click handlers, so
            // those handlers must work with either list view as the sender.
            historyListView.PreviewMouseWheel += baz;
            historyListView.SizeChanged += Q7hZiZ;
            historyListView.MouseRightButtonUp += TBZ7vZ;
            historyListView.Loaded += bby;

            detailsButton.Click += bbh;
            activityButton.Click += eGhmRZ;
            activityButton.MouseEnter += bat;
            activityButton.MouseLeave += bau;
            summaryButton.Click += bbv;
        }

        #endregion Layout Events

        #region Job List

        /// <summary>
        /// Determines whether the job item carries the given job name, ignoring case.
        /// </summary>
        /// <param name="jobItem">The job item.</param>
        /// <param name="jobName">The job name.</param>
        /// <returns><c>true</c> if the names match; otherwise, <c>false</c>.</returns>
        private static bool IsJobNamed(JobListItem jobItem, string jobName)
        {
            // The static string.Equals returns true when both names are null and false when only
            // one is null; for example "Report" and "REPORT" match, while "Report " with a
            // trailing space does not.
            return string.Equals(jobItem.JobName, jobName, StringComparison.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// Adds the job item to the job list.
        /// </summary>
        /// <param name="jobItem">The job item.</param>
        private void AddJobListItem(JobListItem jobItem)
        {
            // Items added here are counted by ShowJobList and searched there for the job to
            // select; duplicates are kept, and the lookup then takes the first match in collection
            // order.
            JobListItemCollection.Add(jobItem);
        }

        /// <summary>
        /// Shows the loaded jobs, applies the chosen grouping and selects the requested job.
        /// </summary>
        /// <param name="jobToSelect">The job to select.</param>
        /// <param name="recentlyCreatedJob">The recently created job.</param>
        private void ShowJobList(string jobToSelect, string recentlyCreatedJob)
        {
            // The count is shown before the grouping and selection below, so it reflects the whole
            // collection, including any items the view filters hide.
            jobCountText.Visibility = Visibility.Visible;
            // The count sits between two stored text pieces; with five items the middle of the
            // text reads 5.
            jobCountText.Text = string.Concat(HiddenStrings.awx.mva(), JobListItemCollection.Count.ToString(), HiddenStrings.awx.mdn());

            JobListItem selectedJob = null;
            // Trim is called on both arguments, so neither may be null; an empty or all-space name
            // counts as no request.
            if (!string.IsNullOrEmpty(jobToSelect.Trim()))
            {
                selectedJob = JobListItemCollection.Cast<JobListItem>().Where(item => IsJobNamed(item, jobToSelect)).FirstOrDefault();
            }
            else if (selectedJob == null && !string.IsNullOrEmpty(recentlyCreatedJob.Trim()))
            {
                // This branch is reached only when jobToSelect is blank. A named job that matches
                // nothing therefore skips recentlyCreatedJob and falls through to the first-item
                // selection below.
                selectedJob = JobListItemCollection.Cast<JobListItem>().Where(item => IsJobNamed(item, recentlyCreatedJob)).FirstOrDefault();
            }

            if (jobListView != null)
            {
                // Each index picks a property, a group-name converter and a sort direction. Any
                // other index, such as -1 when nothing is chosen, leaves the view's current
                // grouping and sorting in place.
                switch (jobGroupingComboBox.SelectedIndex)
                {
                    case 0:
                        GroupJobListView(HiddenStrings.awx.mnp(), new RelativeNameConverter(), ListSortDirection.Ascending);
                        break;
                    case 1:
                        // With no direction given, GroupJobListView adds no sort description, so
                        // items keep their source order within each date group.
                        GroupJobListView(HiddenStrings.awx.л(), new RelativeDateValueConverter(), null);
                        break;
                    case 2:
                        GroupJobListView(HiddenStrings.awx.met(), new RelativeCategoryConverter(), ListSortDirection.Ascending);
                        break;
                    case 3:
                        // Without a converter the groups are named by the raw property value; this
                        // case and the next differ only in sort direction.
                        GroupJobListView(HiddenStrings.awx.mns(), null, ListSortDirection.Ascending);
                        break;
                    case 4:
                        GroupJobListView(HiddenStrings.awx.mmv(), null, ListSortDirection.Descending);
                        break;
                }
            }

            // The item found above is selected as is, so it must be an instance from the list's
            // source for the selection to take.
            if (selectedJob != null)
            {
                jobListView.SelectedItem = selectedJob;
            }
            else if (jobListView.Items.Count > 0)
            {
                // Items follows the grouped and sorted view, so the fallback is the first item in
                // display order rather than the first item added; an empty list leaves the
                // selection unchanged.
                jobListView.SelectedItem = jobListView.Items[0];
            }

            // Hiding the progress bar and showing the refresh button ends the loading state before
            // the list is handed on to LVq4N.
            jobProgressBar.Visibility = Visibility.Collapsed;
            jobRefreshButton.Visibility = Visibility.Visible;
            LVq4N();
        }

        /// <summary>
        /// Groups the job list by the given property and sorts it when a direction is given.
        /// </summary>
        /// <param name="propertyName">The property to group by.</param>
        /// <param name="converter">The group name converter.</param>
        /// <param name="sortDirection">The sort direction, or <c>null</c> for no sorting.</param>
        private void GroupJobListView(string propertyName, IValueConverter converter, ListSortDirection? sortDirection)
        {
            // The default view is the one shared by every control bound to the same source, so the
            // grouping set here also applies to any other control bound to it.
            ICollectionView view = CollectionViewSource.GetDefaultView(jobListView.ItemsSource);
            // Both lists are cleared first so that exactly one grouping and at most one sort
            // remain; choosing index 2 and then index 0 leaves only the index 0 grouping.
            view.GroupDescriptions.Clear();
            view.GroupDescriptions.Add(new PropertyGroupDescription(propertyName, converter));
            view.SortDescriptions.Clear();
            // The sort uses the same property as the grouping, so the groups and the items inside
            // them come out in that property's order.
            if (sortDirection.HasValue)
            {
                view.SortDescriptions.Add(new SortDescription(propertyName, sortDirection.Value));
            }
        }

        #endregion Job List
    }
}
