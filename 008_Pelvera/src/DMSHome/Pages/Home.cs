/*
 * Runs the search, layout, delete and details actions for the Home page's job list (lvJobs) and
 * job-instance list (lvJobInstances). Pressing Return in a search box builds a new collection,
 * either from task folders on disk or from the task history table. A Background-priority
 * dispatcher call then regroups that list's default collection view and highlights the search term
 * in each row it can realize, by walking the row's visual tree. Other handlers switch the job list
 * between a wide and a narrow layout and resize its columns. They also send the mouse wheel to the
 * list's inner ScrollViewer, delete jobs or history folders after checks, fill the details panel
 * from folder statistics, and mark favourites. Grouping lives on the default view of the list's
 * current ItemsSource, so each method that replaces or rebinds a collection sets its grouping
 * again.
 */
namespace DMSHome.Pages
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Documents;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Threading;
    using System.Xml.Linq;
    
    using Pelvera.DMS;
    using Pelvera.XPlica;

    using JobManager = Pelvera.DMS.TaskManager;
    using System.Text.RegularExpressions;
    using GridView = System.Windows.Controls.GridView;

    public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask,
                            ITemplateManager, INotifyPropertyChanged
    {
        /// <summary>
        /// Regroups the instance list when the sort box changes. Index 1 groups by task name
        /// through RelativeJobNameConverter and sorts names ascending. Index 0 groups by execution
        /// date through RelativeDateValueConverter with no sort, so rows keep their source order
        /// inside each group. Any other index leaves the view as it is.
        /// </summary>
        private void comboboxSortItems_Changed(object sender, SelectionChangedEventArgs e)
        {
            // Guards the case where the selection event fires before lvJobInstances exists, as can
            // happen while the page's XAML is still being loaded.
            if (lvJobInstances != null)
            {
                if ((sender as ComboBox).SelectedIndex == 1)
                {
                    // The grouping is attached to the default view of whatever collection
                    // ItemsSource holds now, so it has to be applied again after ItemsSource
                    // changes.
                    CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobInstances.ItemsSource);
                    // Clearing first keeps a single grouping level; without it each change would
                    // nest a new level of groups inside the old ones.
                    itemSource.GroupDescriptions.Clear();
                    itemSource.GroupDescriptions.Add(new
                        PropertyGroupDescription(constants.Name, new RelativeJobNameConverter()));
                    itemSource.SortDescriptions.Clear();
                    itemSource.SortDescriptions.Add(new SortDescription(constants.Name, ListSortDirection.Ascending));
                }
                else if ((sender as ComboBox).SelectedIndex == 0)
                {
                    CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobInstances.ItemsSource);
                    itemSource.GroupDescriptions.Clear();
                    itemSource.GroupDescriptions.Add(new
                        PropertyGroupDescription(constants.ExecutedOn, new RelativeDateValueConverter()));
                    itemSource.SortDescriptions.Clear();
                }
            }
        }

        /// <summary>
        /// When the job search box is emptied and jobs are listed, the first job is selected so the
        /// details and buttons keep a target. The list itself is not reloaded here; that happens on
        /// Return in SearchBoxtextChanged.
        /// </summary>
        private void ClearSearchBoxText(object sender, TextChangedEventArgs e)
        {
            if (txtJobSearch.Text == string.Empty && lvJobs.Items.Count > 0)
            {
                lvJobs.SelectedItem = lvJobs.Items[0];
            }
        }
        
        /// <summary>
        /// Does for the instance search box what ClearSearchBoxText does for the job search box:
        /// selects the first instance once the box is empty.
        /// </summary>
        private void ClearInstanceSearchBoxText(object sender, TextChangedEventArgs e)
        {
            if (this.txtInstanceSearch.Text == string.Empty && this.lvJobInstances.Items.Count > 0)
            {
                this.lvJobInstances.SelectedItem = this.lvJobInstances.Items[0];
            }
        }

        private void JobListView_Loaded(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Acts only on Return. With text, it rebuilds JobListItemCollection from the subfolders of
        /// TaskManager.TasksFolderPath whose names contain the text, ignoring case; e.g. "inv"
        /// matches a folder named "Invoices2". Folders are visited newest creation time first,
        /// which is the order of the new collection before any sort is applied.
        /// </summary>
        private void SearchBoxtextChanged(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                if (!string.IsNullOrEmpty(txtJobSearch.Text))
                {
                    // A new collection is created rather than the old one cleared; the queued step
                    // below reads lvJobs.ItemsSource after this replacement.
                    JobListItemCollection = new ObservableCollection<JobListItem>();

                    string tasksFolderPath = TaskManager.TasksFolderPath;

                    // If the tasks folder does not exist the collection stays empty, and the
                    // queued step then shows the no-match message.
                    if (Directory.Exists(tasksFolderPath))
                    {
                        DirectoryInfo dirInfo = new DirectoryInfo(tasksFolderPath);

                        var query = (from info in dirInfo.GetDirectories()
                                     orderby info.CreationTime descending
                                     select info).ToArray();

                        foreach (DirectoryInfo directoryInfo in query)
                        {
                            // Errors are caught per folder. A folder whose settings cannot be read
                            // shows its exception message and is skipped, and the search goes on
                            // with the next folder.
                            try
                            {
                                if (directoryInfo.Name.ToLower().Contains(txtJobSearch.Text.ToLower()))
                                {
                                    BrushConverter bc = new BrushConverter();
                                    // BorderLine1 is the default line colour. It is replaced with
                                    // green only when the task's folder holds an export.xml file,
                                    // checked on the path built below.
                                    Brush brush = (Brush)bc.ConvertFromString(constants.BorderLine1);

                                    if (File.Exists(TaskManager.TasksFolderPath + @"\" + directoryInfo.Name + @"\export.xml"))
                                    {
                                        brush = Brushes.Green;
                                    }
                                    // Type, description and category come from the task's
                                    // taskfile.xml. The created, modified and accessed times come
                                    // from the folder itself.
                                    Pelvera.Dockit.Importing.Model.TaskSettings ts = new Pelvera.Dockit.Importing.Model.TaskSettings(directoryInfo.Name, "taskfile.xml");

                                    JobListItem jobListItem = new JobListItem(directoryInfo.Name, ts.TaskType, ts.Description, directoryInfo.CreationTime.ToString(), directoryInfo.LastWriteTime.ToString(), directoryInfo.LastAccessTime.ToString(),
                                        constants.InstantTask, string.Format(constants.ExecuteTask, constants.InstantTask, constants.InstantTask), brush);

                                    jobListItem.Category = ts.CategoryName;
                                    
                                    // Import and update jobs get a top margin of 8 and export jobs
                                    // 4. A type matching none of the three keeps the item's
                                    // default image and margin.
                                    if (ts.TaskType == constants.Import)
                                    {
                                        jobListItem.Image = constants.ImportJob;
                                        jobListItem.Margin = new Thickness(4, 8, 4, 4);
                                    }
                                    else if (ts.TaskType == constants.Export)
                                    {
                                        jobListItem.Image = constants.ExportJob;
                                        jobListItem.Margin = new Thickness(4, 4, 4, 4);
                                    }
                                    else if (ts.TaskType == constants.Update)
                                    {
                                        jobListItem.Image = constants.UpdateDefinition;
                                        jobListItem.Margin = new Thickness(4, 8, 4, 4);
                                    }

                                    JobListItemCollection.Add(jobListItem);
                                }
                            }
                            catch (Exception ex)
                            {
                                MessageBox.Show(ex.Message);
                            }
                        }
                    }

                    // Grouping and highlighting are queued at Background priority. This lets the
                    // list bind to the new collection and build its containers first. The grouping
                    // cases depend on instanceSortComboBox.SelectedIndex: 0 name, 1 modified date, 2 category, 3
                    // favourite. Any other index keeps the current view.
                    lvJobs.Items.Dispatcher.Invoke(new Action(delegate
                    {
                        // With no matches the message shows the searched text, and the method
                        // returns before any grouping or highlighting.
                        if (JobListItemCollection.Count == 0)
                        {
                            MessageBox.Show(constants.NoMatchFound + txtJobSearch.Text, constants.Results, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                            return;
                        }
                        if (lvJobs != null)
                        {
                            if (instanceSortComboBox.SelectedIndex == 0)
                            {
                                CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobs.ItemsSource);
                                itemSource.GroupDescriptions.Clear();
                                itemSource.GroupDescriptions.Add(new
                                    PropertyGroupDescription(constants.Name, new RelativeNameConverter()));
                                itemSource.SortDescriptions.Clear();
                                itemSource.SortDescriptions.Add(new SortDescription(constants.Name, ListSortDirection.Ascending));
                            }
                            else if (instanceSortComboBox.SelectedIndex == 1)
                            {
                                CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobs.ItemsSource);
                                itemSource.GroupDescriptions.Clear();
                                itemSource.GroupDescriptions.Add(new
                                    PropertyGroupDescription(constants.Modified, new RelativeDateValueConverter()));
                                itemSource.SortDescriptions.Clear();
                            }
                            else if (instanceSortComboBox.SelectedIndex == 2)
                            {
                                CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobs.ItemsSource);
                                itemSource.GroupDescriptions.Clear();
                                itemSource.GroupDescriptions.Add(new PropertyGroupDescription(constants.Category, new RelativeCategoryConverter()));
                                itemSource.SortDescriptions.Clear();
                                itemSource.SortDescriptions.Add(new SortDescription(constants.Category, ListSortDirection.Ascending));
                            }
                            else if (instanceSortComboBox.SelectedIndex == 3)
                            {
                                CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobs.ItemsSource);
                                itemSource.GroupDescriptions.Clear();
                                itemSource.GroupDescriptions.Add(new PropertyGroupDescription(constants.Favorite));
                                itemSource.SortDescriptions.Clear();
                                itemSource.SortDescriptions.Add(new SortDescription(constants.Favorite, ListSortDirection.Ascending));
                            }
                        }
                        // Highlighting runs after the grouping, so it works on the containers of
                        // the regrouped list.
                        FindListViewItem(lvJobs, txtJobSearch.Text.Trim());
                    }), DispatcherPriority.Background);
                }
                else
                {
                    // Pressing Return with an empty box reloads the whole job list.
                    LoadJobTaskInstanceCollection(string.Empty);
                }
            }
        }

        /// <summary>
        /// Instance search on Return. With text, it reads every row of the task history table and
        /// keeps the rows whose task name contains the text, ignoring case. With an empty box it
        /// reloads all instances through LoadJobInstances.
        /// </summary>
        private void SearchInstancetextChanged(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                if (!string.IsNullOrEmpty(txtInstanceSearch.Text))
                {
                    JobInstanceItemCollection = new ObservableCollection<JobInstanceListItem>();

                    // Shows the progress bar and hides the count text before the scan starts.
                    this.Dispatcher.Invoke(new Action(delegate
                    {
                        progressBarInstanceCollection.Visibility = Visibility.Visible;
                        txtInstanceCount.Visibility = Visibility.Collapsed;
                    }), DispatcherPriority.Background);

                    string taskHistoryFolderPath = TaskManager.TaskHistoryFolderPath;

                    // A new JobManager is made for each search, and its TaskHistoryTable supplies
                    // the rows; Select() with no filter returns all of them.
                    JobManager jobManager = new JobManager();

                    foreach (DataRow row in jobManager.TaskHistoryTable.Select())
                    {
                        DateTime executedOnDate = (DateTime)row[constants.ExecutedOn];
                        DateTime executionEndedTime = (DateTime)row[constants.ExecutionEnded];
                        // Duration is end minus start; e.g. 10:00:00 to 11:02:05 gives 0 days, 1
                        // hour, 2 minutes and 5 seconds, so the format without days is chosen
                        // below.
                        TimeSpan executionTime = executionEndedTime.Subtract(executedOnDate);
                        string colorLine;

                        // Instant runs take their colour key from their ExecuteType value; every
                        // scheduled run shares ScheduledInstance.
                        if ((bool)row[constants.IsInstant])
                        {
                            colorLine = row[constants.ExecuteType].ToString();
                        }
                        else
                        {
                            colorLine = constants.ScheduledInstance;
                        }

                        string taskType = row[constants.TaskType].ToString();
                        string taskName = row[constants.TaskName].ToString();
                        // This folder name is joined to TaskHistoryFolderPath to make
                        // ActivityLogPath, and it is also passed to the statistics loaders, which
                        // are given only the name.
                        string folderName = row[constants.InstanceFolderPath].ToString();

                        if (taskName.ToLower().Contains(txtInstanceSearch.Text.ToLower()))
                        {
                            string executionObject = executionTime.Days == 0 ? string.Format(constants.FormatStringWODay, executionTime.Hours, executionTime.Minutes, executionTime.Seconds) :
                                string.Format(constants.FormatStringWDay, executionTime.Days, executionTime.Hours, executionTime.Minutes, executionTime.Seconds);

                            // The empty strings stand for the count and size fields. The branches
                            // below fill these in when statistics load, and they stay empty for
                            // other task types.
                            JobInstanceListItem jobInstanceDetail = new JobInstanceListItem(row[constants.TaskName].ToString(), "", row[constants.ExecutedOn].ToString(), row[constants.ExecutionEnded].ToString(), executionObject.ToString(), "", "", "", "", colorLine);

                            jobInstanceDetail.ActivityLogPath = Path.Combine(TaskManager.TaskHistoryFolderPath, folderName);

                            jobInstanceDetail.LogPath = TaskManager.TaskHistoryFolderPath;

                            // Types starting with Import or Export read migrator statistics, and
                            // types starting with constants.SP read backup statistics. Any other
                            // type is added with only the base fields.
                            if (taskType.StartsWith(constants.Import) || taskType.StartsWith(constants.Export))
                            {
                                try
                                {
                                    // If anything in this block throws, the exception is dropped
                                    // and the item is still added, with whatever fields were set
                                    // before the failure.
                                    StatisticsInformation info = new StatisticsInformation();

                                    // The image is chosen by exact type, so a type that only
                                    // starts with Import or Export gets none of these images.
                                    if (taskType == constants.Import)
                                    {
                                        jobInstanceDetail.Image = constants.ImportJob;
                                    }
                                    else if (taskType == constants.Export)
                                    {
                                        jobInstanceDetail.Image = constants.ExportJob;
                                    }
                                    else if (taskType == constants.BackupLog1)
                                    {
                                        jobInstanceDetail.Image = constants.BackupJob;
                                    }
                                    else if (taskType == constants.Update)
                                    {
                                        jobInstanceDetail.Image = constants.UpdateDefinition;
                                    }
                                    else if (taskType == constants.DockitImport)
                                    {
                                        jobInstanceDetail.Image = constants.DockitImport;
                                    }

                                    jobInstanceDetail.Margin = new Thickness(4, 8, 4, 4);

                                    // The loader fills info and returns strings in a fixed order:
                                    // source, completed, ignored and error counts, then source,
                                    // completed, error and ignored sizes. The eight assignments
                                    // below depend on that order.
                                    string[] values = LoadDocKITMigratorStatitics(folderName, ref info);

                                    jobInstanceDetail.StatsInfo = info;

                                    jobInstanceDetail.SourceCount = values[0];
                                    jobInstanceDetail.Completed = values[1];
                                    jobInstanceDetail.Ignored = values[2];
                                    jobInstanceDetail.Errors = values[3];
                                    jobInstanceDetail.SourceSize = values[4];
                                    jobInstanceDetail.CompletedSize = values[5];
                                    jobInstanceDetail.ErrorSize = values[6];
                                    jobInstanceDetail.IgnoredSize = values[7];
                                    jobInstanceDetail.JobType = taskType;
                                }
                                catch (Exception) { }
                            }
                            else if (taskType.StartsWith(constants.SP))
                            {
                                try
                                {
                                    if (taskType == constants.SPListImport)
                                    {
                                        jobInstanceDetail.Image = constants.ExportJob;
                                    }
                                    else
                                    {
                                        jobInstanceDetail.Image = constants.SPRestoreLog;
                                    }

                                    jobInstanceDetail.Margin = new Thickness(4, 4, 4, 4);

                                    SPStatisticsInformation info = new SPStatisticsInformation();

                                    // From the backup loader only the first four strings are read,
                                    // in the order source, completed, errors, ignored. Here errors
                                    // comes before ignored, unlike the migrator order above.
                                    string[] values = LoadDockITBackupStatitics(folderName, ref info);

                                    jobInstanceDetail.SourceCount = values[0];
                                    jobInstanceDetail.Completed = values[1];
                                    jobInstanceDetail.Errors = values[2];
                                    jobInstanceDetail.Ignored = values[3];
                                    jobInstanceDetail.SPStatsInfo = info;
                                    jobInstanceDetail.JobType = taskType;
                                }
                                catch (Exception) { }
                            }

                            JobInstanceItemCollection.Add(jobInstanceDetail);
                        }
                    }

                    // Runs after the scan and shows the match count. It then groups by task name,
                    // sorted ascending, when instanceSortComboBox is at index 0, or by execution
                    // date at index 1; other indices keep the current view. Last, it hides the
                    // progress bar and highlights the term.
                    this.Dispatcher.Invoke(new Action(delegate
                    {
                        txtInstanceCount.Visibility = Visibility.Visible;
                        txtInstanceCount.Text = JobInstanceItemCollection.Count.ToString() + constants.Instances;

                        if (lvJobInstances != null)
                        {
                            if (instanceSortComboBox.SelectedIndex == 0)
                            {
                                CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobInstances.ItemsSource);
                                itemSource.GroupDescriptions.Clear();
                                itemSource.GroupDescriptions.Add(new
                                    PropertyGroupDescription(constants.Name, new RelativeJobNameConverter()));
                                itemSource.SortDescriptions.Clear();
                                itemSource.SortDescriptions.Add(new SortDescription(constants.Name, ListSortDirection.Ascending));
                            }
                            else if (instanceSortComboBox.SelectedIndex == 1)
                            {
                                CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobInstances.ItemsSource);
                                itemSource.GroupDescriptions.Clear();
                                itemSource.GroupDescriptions.Add(new
                                    PropertyGroupDescription(constants.ExecutedOn, new RelativeDateValueConverter()));
                                itemSource.SortDescriptions.Clear();
                            }
                        }

                        // The progress bar is hidden before highlighting starts, even though
                        // highlighting may still take time on a long list.
                        progressBarInstanceCollection.Visibility = Visibility.Collapsed;

                        FindListViewItem(this.lvJobInstances, txtInstanceSearch.Text.Trim());
                    }), DispatcherPriority.Background);
                }
                else
                {
                    LoadJobInstances();
                }
            }
        }

        /// <summary>
        /// Highlights searchedText in every row. Each item is scrolled into view after a layout
        /// pass, so that a virtualizing panel creates its container. ContainerFromIndex returns
        /// null for items with no container, and those rows are skipped. When the loop ends the
        /// list is left scrolled to its last item. Any exception stops the loop and is logged with
        /// ErrorMessage10.
        /// </summary>
        public void FindListViewItem(ListView requestedListview, string searchedText)
        {
            try
            {
                for (int i = 0; i < requestedListview.Items.Count; i++)
                {
                    // The layout pass before each scroll lets containers made by the previous
                    // ScrollIntoView be generated, so the lookup below can find them.
                    requestedListview.UpdateLayout();
                    requestedListview.ScrollIntoView(requestedListview.Items[i]);
                    ListViewItem myListViewItem = (ListViewItem)requestedListview.ItemContainerGenerator.ContainerFromIndex(i);
                    if (myListViewItem != null)
                    {
                        HighlightSearchedText(myListViewItem, searchedText);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(constants.ProjectModuleName, constants.ErrorMessage10, ex.Message);
            }
        }

        /// <summary>
        /// Walks the visual tree depth first until it reaches a TextBlock with text, then rebuilds
        /// that TextBlock's inlines. Other objects, including TextBlocks with empty text, are
        /// searched through their visual children. Once a TextBlock has been rebuilt its own
        /// children are not searched. Errors are logged with ErrorMessage1.
        /// </summary>
        private void HighlightSearchedText(object searchObject, string searchedText)
        {
            try
            {
                if (searchObject != null)
                {
                    TextBlock myTextBlock = searchObject as TextBlock;
                    if (searchObject is TextBlock && !string.IsNullOrEmpty(myTextBlock.Text))
                    {
                        // The escaped search text goes inside the one capture group built from the
                        // bracket constants. So the whole term, with no case, is a match, and
                        // characters such as "(", "." or "\" in the search match themselves.
                        regEx = new Regex(constants.OpenSquareBracket + Regex.Escape(searchedText) + constants.CloseSquareBracket, RegexOptions.IgnoreCase);
                        myTextBlock = searchObject as TextBlock;

                        // An empty term puts the text back as a single plain run, which removes
                        // the highlights left by an earlier search.
                        if (searchedText.Length == 0)
                        {
                            string myString = myTextBlock.Text;
                            myTextBlock.Inlines.Clear();
                            myTextBlock.Inlines.Add(myString);
                        }
                        else
                        {
                            // Split puts each match between the pieces, as the pattern has a
                            // capture group, so the rebuilt text keeps every character. Each piece
                            // is then tested again, so only the pieces holding the term get the
                            // yellow background.
                            string[] searchWords = regEx.Split(myTextBlock.Text);
                            myTextBlock.Inlines.Clear();
                            foreach (string word in searchWords)
                            {
                                // e.g. searching "log" in "Backup Log file" splits into "Backup ",
                                // "Log" and " file"; only "Log" matches, so only that piece
                                // becomes a yellow Run.
                                if (regEx.Match(word).Success)
                                {
                                    Run myRun = new Run(word);
                                    myRun.Background = Brushes.Yellow;
                                    myTextBlock.Inlines.Add(myRun);
                                }
                                else
                                {
                                    myTextBlock.Inlines.Add(word);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Recurses into each visual child with the same term; a null child ends
                        // that branch through the null check above.
                        for (int i = 0; i < VisualTreeHelper.GetChildrenCount(searchObject as DependencyObject); i++)
                        {
                            HighlightSearchedText(VisualTreeHelper.GetChild(searchObject as DependencyObject, i), searchedText);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(constants.ProjectModuleName, constants.ErrorMessage1, ex.Message);
            }
        }

        /// <summary>
        /// Sends the wheel to the ScrollViewer inside the list under the pointer, one line per
        /// event. A positive Delta, wheel turned away from the user, scrolls up, or left when the
        /// list has nothing to scroll vertically. Handled is set in both cases so the event does
        /// not reach outer scrolling elements.
        /// </summary>
        private void ListView_MouseWheel(object sender, MouseWheelEventArgs e)
        {
            // The event may come from any element inside the list, so the nearest ListView above
            // that element is looked up.
            var lv = (ListView)VisualTree.GetParent(e.OriginalSource, typeof(ListView));
            if (lv != null)
            {
                ScrollViewer scrollViewer = GetTemplateChildByName(lv);

                if (scrollViewer != null)
                {
                    // there is not enough items, scroll horizontally
                    if (scrollViewer.ScrollableHeight == 0)
                    {
                        if (e.Delta > 0)
                        {
                            scrollViewer.LineLeft();
                        }
                        else
                        {
                            scrollViewer.LineRight();
                        }

                        e.Handled = true;
                        return;
                    }

                    if (e.Delta > 0)
                    {
                        scrollViewer.LineUp();
                    }
                    else
                    {
                        scrollViewer.LineDown();
                    }

                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Depth-first search for a ScrollViewer. Each child is tested before its descendants and
        /// siblings are taken in order, so the first one met is returned. The result is null when
        /// there is none or when an exception occurs during the walk.
        /// </summary>
        public ScrollViewer GetTemplateChildByName(DependencyObject parent)
        {
            try
            {
                int childrenCount = VisualTreeHelper.GetChildrenCount(parent);
                for (int i = 0; i < childrenCount; i++)
                {
                    DependencyObject child = VisualTreeHelper.GetChild(parent, i);
                    if (child is ScrollViewer)
                    {
                        return child as ScrollViewer;
                    }

                    ScrollViewer temp = GetTemplateChildByName(child);
                    if (temp != null)
                    {
                        return temp;
                    }
                }
            }
            catch (Exception) { }

            return null;
        }
        
        /// <summary>
        /// Wide layout: takes the view, item container style, items panel and group style from page
        /// resources by their constant keys. It also hides the expand/collapse-all button, which
        /// the narrow layout shows again.
        /// </summary>
        private void ListViewWide_Onclick(object sender, RoutedEventArgs e)
        {
            lvJobs.View = this.Resources[constants.SecondLVStyle] as ViewBase;
            lvJobs.ItemContainerStyle = this.Resources[constants.SecondLiteItemTemplateStyle] as Style;
            lvJobs.ItemsPanel = this.Resources[constants.ItemTemplate] as ItemsPanelTemplate;
            // GroupStyle is cleared before adding, so the list carries only the group style of the
            // current layout.
            lvJobs.GroupStyle.Clear();
            lvJobs.GroupStyle.Add(this.Resources[constants.SecondGroupStyle] as GroupStyle);
            btnExpandCollapseAll.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Narrow layout: restores the first grid view, then sizes every column except the first to
        /// (width − 75) / 6; e.g. a list 675 wide gives each of those columns a width of 100. The
        /// resource under FirstLVStyle is used as a GridView for this sizing.
        /// </summary>
        private void ListViewNarrow_Onclick(object sender, RoutedEventArgs e)
        {
            btnExpandCollapseAll.Visibility = Visibility.Visible;
            lvJobs.View = this.Resources[constants.FirstLVStyle] as ViewBase;
            lvJobs.ItemContainerStyle = this.Resources[constants.ItemContainerStyle] as Style;
            // itemPanelTemplate holds the panel template that the narrow layout goes back to. The wide layout
            // replaces it with a resource.
            lvJobs.ItemsPanel = itemPanelTemplate;
            lvJobs.GroupStyle.Clear();
            lvJobs.GroupStyle.Add(this.Resources[constants.FirstLiteGroupStyle] as GroupStyle);

            double lvTasksWidth = lvJobs.ActualWidth;
            // ActualWidth is 0 before the list has been laid out. Sizing is skipped then, because
            // the formula would give negative widths.
            if (lvTasksWidth > 0)
            {
                for (int i = 0; i < (lvJobs.View as GridView).Columns.Count; i++)
                {
                    if (i != 0)
                    {
                        (lvJobs.View as GridView).Columns[i].Width = ((lvTasksWidth - 75) / 6);
                    }
                }
            }
        }

        /// <summary>
        /// On resize, uses the same column formula as the narrow layout. This happens only when the
        /// list can scroll vertically (ScrollableHeight not 0) and has a width; otherwise the
        /// widths stay as they were.
        /// </summary>
        private void JobListView_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            double lvTasksWidth = lvJobs.ActualWidth;
            ScrollViewer scrollViewer = GetTemplateChildByName(lvJobs);
            if (scrollViewer != null && scrollViewer.ScrollableHeight != 0)
            {
                if (lvTasksWidth > 0)
                {
                    for (int i = 0; i < (lvJobs.View as GridView).Columns.Count; i++)
                    {
                        if (i != 0)
                        {
                            (lvJobs.View as GridView).Columns[i].Width = ((lvTasksWidth - 75) / 6);
                        }

                    }
                }
            }
        }

        /// <summary>
        /// Deletes one history instance only when its Unlock flag is set; otherwise a cannot-delete
        /// message is shown. The folder at ActivityLogPath is deleted first, and the item leaves
        /// selectedJobs only if that call returns true. Exceptions are logged with ErrorMessage4
        /// and not shown.
        /// </summary>
        public void RemoveInstance(JobInstanceListItem detail)
        {
            string folderPath = detail.ActivityLogPath;
            bool isRemovable = detail.Unlock;
            try
            {
                JobManager jobManager = new JobManager();

                DataTable taskHistoryTable = jobManager.TaskHistoryTable;

                if (isRemovable)
                {
                    if (Pelvera.DMS.TaskManager.DeleteTaskHistoryFolder(folderPath, true) == true)
                    {
                        this.selectedJobs.Remove(detail);
                        
                        // Setting ItemsSource to null and back makes the list rebind to
                        // selectedJobs after the removal. The grouping by execution date is then
                        // applied again.
                        lvJobInstances.ItemsSource = null;
                        lvJobInstances.ItemsSource = selectedJobs;

                        CollectionView itemSource = (CollectionView)CollectionViewSource.GetDefaultView(lvJobInstances.ItemsSource);
                        itemSource.GroupDescriptions.Clear();
                        itemSource.GroupDescriptions.Add(new
                            PropertyGroupDescription(constants.ExecutedOn, new RelativeDateValueConverter()));
                        itemSource.SortDescriptions.Clear();
                    }
                }
                else
                {
                    MessageBox.Show(constants.NoDelete, constants.CannotDelete, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(constants.ProjectModuleName, constants.ErrorMessage4, ex.Message);
            }
        }
        
        /// <summary>
        /// The refresh button calls DeleteTask with no item, so it asks to delete the selected jobs
        /// rather than reloading the list.
        /// </summary>
        private void BtnRefresh(object sender, RoutedEventArgs e)
        {
            DeleteTask(null);
        }

        /// <summary>
        /// Enables the nine job buttons only when JobListItemCollection exists and holds at least
        /// one item. DeleteTask calls this when its last job is removed.
        /// </summary>
        private void SetButtonStatus()
        {
            btnActivity.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnEdit.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnRun.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnSchedule.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnDelete.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnClone.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnHistory.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnDetails.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
            btnFavourite.IsEnabled = JobListItemCollection != null && JobListItemCollection.Count > 0;
        }

        /// <summary>
        /// With no item, deletes every selected job after one confirmation; with an item, deletes
        /// just that job after its own confirmation. A job leaves JobListItemCollection only when
        /// TaskManagerBase.DeleteTask returns true, so a job that fails to delete stays listed.
        /// Exceptions are logged with ErrorMessage2.
        /// </summary>
        private void DeleteTask(JobListItem item = null)
        {
            List<JobListItem> listItems = new List<JobListItem>();

            try
            {
                if (item == null)
                {
                    // The selected items are copied to a list first, because removing items from
                    // the collection changes SelectedItems while it would be iterated.
                    foreach (JobListItem itemT in lvJobs.SelectedItems)
                    {
                        listItems.Add(itemT);
                    }

                    MessageBoxResult result;
                    // With exactly one job selected, the question names that job. Any other count,
                    // including none, uses the general question, and with none the loop below does
                    // nothing.
                    if (listItems.Count == 1)
                    {
                        result = MessageBox.Show(constants.AreYouSureWantDelete + listItems[0].JobName + "?", constants.DeleteJob, MessageBoxButton.YesNo, MessageBoxImage.Question);
                    }
                    else
                    {
                        result = MessageBox.Show(constants.AreYouSureWantDeleteSelcJobs, constants.DeleteJob, MessageBoxButton.YesNo, MessageBoxImage.Question);
                    }

                    if (result == MessageBoxResult.Yes)
                    {
                        foreach (JobListItem itemT in listItems)
                        {
                            TaskManagerBase taskManager = new TaskManagerBase();
                            if (itemT != null && taskManager.DeleteTask(itemT.JobName) == true)
                            {
                                JobListItemCollection.Remove(itemT);
                                // After each removal the first job is selected again. When the
                                // list becomes empty, SetButtonStatus disables the job buttons
                                // instead.
                                if (JobListItemCollection.Count > 0)
                                {
                                    lvJobs.SelectedIndex = 0;
                                }
                                else
                                {
                                    SetButtonStatus();
                                }
                                this.UpdateLayout();
                            }
                        }
                    }
                }
                else
                {
                    if (item != null)
                    {
                        MessageBoxResult result = MessageBox.Show(constants.AreYouSureWantDelete + item.JobName + "?", constants.DeleteJob, MessageBoxButton.YesNo, MessageBoxImage.Question);
                        if (result == MessageBoxResult.Yes)
                        {
                            TaskManagerBase jobManager = new TaskManagerBase();
                            // Unlike the multi-select branch, this one neither reselects a job nor
                            // updates the buttons after the removal.
                            if (jobManager.DeleteTask(item.JobName) == true)
                            {
                                JobListItemCollection.Remove(item);
                                this.UpdateLayout();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(constants.ProjectModuleName, constants.ErrorMessage2, ex.Message);
            }
        }

        private void Button_MouseEnter(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Hand;
        }

        private void Button_MouseLeave(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Arrow;
        }

        private void OpenPanel(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Fills the details panel for the selected job and shows it in place of the properties
        /// panel. A job must be selected, because the selected item is used without a null check.
        /// </summary>
        private void ExpandInfo(object sender, RoutedEventArgs e)
        {
            detailsHeader.Background = Brushes.Transparent;
            BrushConverter bc = new BrushConverter();
            Brush brush4 = (Brush)bc.ConvertFrom(constants.BorderLine1);
            // Freezing makes the brush read-only, which WPF requires before a brush can be shared
            // across threads, and it also spares change tracking.
            brush4.Freeze();
            detailsHeaderMarker.Fill = brush4;

            JobListItem item = lvJobs.SelectedItem as JobListItem;

            // GetFolderSize returns three fields separated by constants.ForwardSlash. The text
            // before the first separator and the text between the first and last separators fill
            // the NumberOfFilesInFolder format. The text after the last separator is the size
            // scaled below.
            string fileInfo = GetFolderSize(item.JobName);

            string count = string.Format(constants.NumberOfFilesInFolder, fileInfo.Substring(0, fileInfo.IndexOf(constants.ForwardSlash)), fileInfo.Substring(fileInfo.Substring(0, fileInfo.IndexOf(constants.ForwardSlash)).Length + 1, fileInfo.LastIndexOf(constants.ForwardSlash) - (fileInfo.Substring(0, fileInfo.IndexOf(constants.ForwardSlash)).Length + 1)));

            string size = fileInfo.Substring(fileInfo.LastIndexOf(constants.ForwardSlash) + 1);

            // Values over 1024 are divided by 1024, and values still over 1024 after that are
            // divided twice; results are rounded to 3 places. e.g. 3,145,728 gives 3 with
            // constants.MB, 2,048 gives 2 with KB, and exactly 1,024 stays 1024 with B.
            if (Convert.ToDouble(size) > 1024)
            {
                double temp1 = Convert.ToDouble(size) / 1024;
                if (temp1 > 1024)
                {
                    temp1 = Convert.ToDouble(size) / 1024 / 1024;
                    size = Math.Round(temp1, 3).ToString() + constants.MB;
                }
                else
                {
                    size = Math.Round(temp1, 3).ToString() + constants.KB;
                }
            }
            else
            {
                size = Math.Round(Convert.ToDouble(size), 3).ToString() + constants.B;
            }

            JobListItem jobDetail = lvJobs.SelectedItem as JobListItem;
            txtDetailsTitle.Text = constants.Details + jobDetail.JobName;
            txtDetailsDescription.Text = jobDetail.Description;
            txtDetailsCreated.Text = jobDetail.Created;
            txtDetailsModified.Text = jobDetail.Modified;
            txtDetailsSize.Text = size;
            txtDetailsCount.Text = count;

            // CloseRightPanel sets this column to zero width. The panel opens at 450 only from
            // that closed state, so a width the column already has is kept.
            if (detailsColumn.ActualWidth == 0)
            {
                detailsColumn.Width = new GridLength(450);
            }

            jobPropertiesPanel.Visibility = Visibility.Collapsed;
            jobDetailsPanel.Visibility = Visibility.Visible;
        }
        
        /// <summary>
        /// Marks the selected job as a favourite by setting Favorite to constants.Yes. Grouping
        /// index 3 groups and sorts on this value. A job must be selected.
        /// </summary>
        private void Favourite_Click(object sender, RoutedEventArgs e)
        {
            JobListItem ii = lvJobs.SelectedItem as JobListItem;
            ii.Favorite = constants.Yes;
        }

        /// <summary>
        /// Sets Favorite on the selected job to constants.No; like Favourite_Click it needs a
        /// selected job.
        /// </summary>
        private void UnFavourite_Click(object sender, RoutedEventArgs e)
        {
            JobListItem ii = lvJobs.SelectedItem as JobListItem;
            ii.Favorite = constants.No;
        }

        /// <summary>
        /// Returns the control's top-left corner in screen coordinates, converted from device
        /// pixels to device-independent units. e.g. at a 1.5 scale a screen point of (300, 150)
        /// becomes (200, 100). The control must be shown, since PointToScreen and FromVisual need a
        /// presentation source.
        /// </summary>
        private Point GetTransformedPoint(Control controlObject)
        {
            Point theCalloutPoint = controlObject.PointToScreen(new Point(0, 0));

            return PresentationSource.FromVisual(controlObject).CompositionTarget.TransformFromDevice.Transform(theCalloutPoint);
        }
        /// <summary>
        /// Closing sets the details column to zero width and collapses the panel. ExpandInfo checks
        /// for that zero width when it reopens the panel.
        /// </summary>
        private void CloseRightPanel(object sender, RoutedEventArgs e)
        {
            detailsColumn.Width = new GridLength(0);
            jobDetailsPanel.Visibility = Visibility.Collapsed;
        }
    }
}
