/*
 * Loads and refreshes the Home page's job run history, opens job editors and starts job runs.
 * LoadJobInstances reads the task history table on a background thread, turns each row into a
 * JobInstanceListItem with statistics chosen by job type, and passes each item to the UI thread to
 * add to JobInstanceItemCollection before grouping the run list. DoAction checks evaluation
 * limits, scheduled jobs and the names in arrayList, builds user strings from the job's saved
 * settings, and starts an external process whose Exited event leads to RefreshAfterJobExit, which
 * rescans task folders and reloads the history. EditJob opens a settings wizard matching the job
 * type and calls DoAction on OK, while Reload restores the default panel, reloads the job list and
 * calls DoAction. The _generating and firstInstance flags mark loads in progress.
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
  using System.Globalization;
  using System.IO;
  using System.Threading.Tasks;
  using System.Windows;
  using System.Windows.Controls;
  using System.Windows.Data;
  using System.Windows.Input;
  using System.Windows.Markup;
  using System.Windows.Navigation;
  using System.Windows.Threading;
  using DockitMigrator.View.DMSHome;
  using Microsoft.VisualBasic.CompilerServices;
  using Pelvera.DMS;
  using Pelvera.DocKIT.Core.Logging;
  using Pelvera.Dockit.UIManagement.Wizard;
  using Pelvera.Windows.Application.Logging;
  using Pelvera.Windows.Application.Usage;

  public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged, IComponentConnector, IStyleConnector
  {
    /// <summary>
    /// Runs off the UI thread (HomePage_Loaded and RefreshAfterJobExit start it through
    /// Task.Factory), so every control access is marshalled through Dispatcher.Invoke.
    /// firstInstance is false for the whole load and is set back to true at the end even when the
    /// load fails.
    /// </summary>
    private void LoadJobInstances()
    {
      try
      {
        this.firstInstance = false;
        // A fresh collection replaces the old one on every load, so runs from an earlier load are
        // never merged with the new rows.
        this.JobInstanceItemCollection = new ObservableCollection<JobInstanceListItem>();
        // Registers the lock lockObj with WPF so bound views can read the collection while items are
        // added to it from this background thread.
        BindingOperations.DisableCollectionSynchronization((IEnumerable) this.JobInstanceItemCollection);
        BindingOperations.EnableCollectionSynchronization((IEnumerable) this.JobInstanceItemCollection, this.lockObj);
        // Shows the progress bar and hides the list and count while rows are read; this waits
        // until the UI thread has applied it.
        this.Dispatcher.Invoke(new Action(() =>
        {
          this.progressBarInstanceCollection.Visibility = Visibility.Visible;
          this.instanceListBorder.Visibility = Visibility.Collapsed;
          this.txtInstanceCount.Visibility = Visibility.Collapsed;
        }), DispatcherPriority.Background);
        string taskHistoryFolderPath = TaskManager.TaskHistoryFolderPath;
        // Rows are visited in the order given by the sort expression passed to Select, which is
        // the order items are appended to the collection.
        foreach (DataRow selectRow in new TaskManager().TaskHistoryTable.Select(string.Empty, HiddenStrings.awx.mux()))
        {
          DateTime startTime = (DateTime) selectRow[HiddenStrings.awx.mmj()];
          DateTime endTime = (DateTime) selectRow[HiddenStrings.awx.mpv()];
          // The duration is end minus start for the run, used only for the text built below.
          TimeSpan duration = endTime.Subtract(startTime);
          // When the row's boolean column is true the status text comes from another column of the
          // row; otherwise a fixed string is used.
          string str1 = (bool) selectRow[HiddenStrings.awx.mpw()] ? selectRow[HiddenStrings.awx.mpy()].ToString() : HiddenStrings.awx.mpx();
          string jobType = selectRow[HiddenStrings.awx.mpz()].ToString();
          string fileName = selectRow[HiddenStrings.awx.mqb()].ToString();
          // Hours, Minutes and Seconds are the components of the span, not totals. A run from
          // 10:00:00 to 11:02:05 gives Days 0, so the shorter format gets 1, 2 and 5; a run of 1
          // day 3 hours uses the longer format with Days 1 and Hours 3.
          string str2 = duration.Days == 0 ? string.Format(HiddenStrings.awx.mqd(), (object) duration.Hours, (object) duration.Minutes, (object) duration.Seconds) : string.Format(HiddenStrings.awx.mqc(), (object) duration.Days, (object) duration.Hours, (object) duration.Minutes, (object) duration.Seconds);
          // The item starts with the run's name, start and end text, the formatted duration and
          // the status text; the count fields are left empty and filled below only for recognised
          // job types.
          JobInstanceListItem instanceItem = new JobInstanceListItem(selectRow[HiddenStrings.awx.mqa()].ToString(), string.Empty, selectRow[HiddenStrings.awx.mmj()].ToString(), selectRow[HiddenStrings.awx.mpv()].ToString(), str2, string.Empty, string.Empty, string.Empty, string.Empty, str1);
          // ActivityLogPath points at this run's own history file, while LogPath is the history
          // folder shared by all runs.
          instanceItem.ActivityLogPath = Path.Combine(TaskManager.TaskHistoryFolderPath, fileName);
          instanceItem.LogPath = TaskManager.TaskHistoryFolderPath;
          // Two job-type prefixes share this branch and read migrator statistics; a third prefix
          // below reads backup statistics, and any other type is added with only its basic fields.
          if (jobType.StartsWith(HiddenStrings.awx.mqe()) || jobType.StartsWith(HiddenStrings.awx.mqf()))
          {
            try
            {
              StatisticsInformation statisticsInformation = new StatisticsInformation();
              // Each exact job type picks its own icon; a type that matches the prefix but none of
              // these names keeps no icon set here.
              if (jobType == HiddenStrings.awx.mlv())
                instanceItem.Image = HiddenStrings.awx.mqg();
              else if (jobType == HiddenStrings.awx.mlu())
                instanceItem.Image = HiddenStrings.awx.mqh();
              else if (jobType == HiddenStrings.awx.mlq())
                instanceItem.Image = HiddenStrings.awx.mqi();
              else if (jobType == HiddenStrings.awx.mlo())
                instanceItem.Image = HiddenStrings.awx.mqj();
              else if (jobType == HiddenStrings.awx.mlr())
                instanceItem.Image = HiddenStrings.awx.mqk();
              instanceItem.Margin = new Thickness(4.0d, 8.0d, 4.0d, 4.0d);
              // The statistics loader fills statisticsInformation by reference and returns text
              // values by position. The array needs at least eight entries; a shorter one throws
              // here and the item is still added with the fields set so far.
              string[] strArray = this.LoadDocKITMigratorStatitics(fileName, ref statisticsInformation);
              instanceItem.StatsInfo = statisticsInformation;
              // Positions 0 to 3 are counts (source, completed, ignored, errors) and 4 to 7 the
              // matching sizes in the order source, completed, error, ignored.
              instanceItem.SourceCount = strArray[0];
              instanceItem.Completed = strArray[1];
              instanceItem.Ignored = strArray[2];
              instanceItem.Errors = strArray[3];
              instanceItem.SourceSize = strArray[4];
              instanceItem.CompletedSize = strArray[5];
              instanceItem.ErrorSize = strArray[6];
              instanceItem.IgnoredSize = strArray[7];
              instanceItem.JobType = jobType;
            }
            catch (Exception ex)
            {
            }
          }
          else if (jobType.StartsWith(HiddenStrings.awx.mog()))
          {
            try
            {
              // One exact backup type gets the same icon as one of the migrator types; every other
              // type with this prefix gets a separate icon.
              if (jobType == HiddenStrings.awx.mls())
                instanceItem.Image = HiddenStrings.awx.mqh();
              else
                instanceItem.Image = HiddenStrings.awx.mql();
              instanceItem.Margin = new Thickness(4.0d, 4.0d, 4.0d, 4.0d);
              SPStatisticsInformation spStatisticsInformation = new SPStatisticsInformation();
              // The backup loader returns only four values, and its order differs from the
              // migrator branch: index 2 is errors and index 3 is ignored.
              string[] strArray = this.LoadDockITBackupStatitics(fileName, ref spStatisticsInformation);
              instanceItem.SourceCount = strArray[0];
              instanceItem.Completed = strArray[1];
              instanceItem.Errors = strArray[2];
              instanceItem.Ignored = strArray[3];
              instanceItem.SPStatsInfo = spStatisticsInformation;
              instanceItem.JobType = jobType;
            }
            catch (Exception ex)
            {
            }
          }
          try
          {
            // Invoke blocks this thread until the UI thread has added the item, so items appear
            // one at a time in row order.
            this.Dispatcher.Invoke(new Action(() => this.JobInstanceItemCollection.Add(instanceItem)), DispatcherPriority.Background);
          }
          catch (Exception ex)
          {
          }
        }
        // Runs once all rows are added: the count text is the final number of items followed by a
        // fixed suffix, and the list replaces the progress bar.
        this.Dispatcher.Invoke(new Action(() =>
        {
          this.txtInstanceCount.Visibility = Visibility.Visible;
          this.txtInstanceCount.Text = this.JobInstanceItemCollection.Count.ToString() + HiddenStrings.awx.mno();
          this.progressBarInstanceCollection.Visibility = Visibility.Collapsed;
          this.instanceListBorder.Visibility = Visibility.Visible;
        }));
        this.Dispatcher.Invoke(new Action(() =>
        {
          // lvJobInstances is null until the page's controls exist. Grouping is skipped in that case.
          if (this.lvJobInstances == null)
            return;
          // Index 1 groups runs by the property named by mnp, converted through
          // RelativeJobNameConverter; index 0 groups by the start-time key through
          // RelativeDateValueConverter. Any other index leaves the view's grouping and sorting
          // unchanged.
          if (this.cboInstanceSortBy.SelectedIndex == 1)
          {
            // The default view is shared by every control bound to the same source, so the
            // grouping set here applies to all of them.
            CollectionView collectionView = (CollectionView) CollectionViewSource.GetDefaultView((object) this.lvJobInstances.ItemsSource);
            collectionView.GroupDescriptions.Clear();
            collectionView.GroupDescriptions.Add((GroupDescription) new PropertyGroupDescription(HiddenStrings.awx.mnp(), (IValueConverter) new RelativeJobNameConverter()));
            collectionView.SortDescriptions.Clear();
            // Both modes sort ascending by the same property, so the grouping changes but the
            // order inside the view does not.
            collectionView.SortDescriptions.Add(new SortDescription(HiddenStrings.awx.mnp(), ListSortDirection.Ascending));
            return;
          }
          if (this.cboInstanceSortBy.SelectedIndex == 0)
          {
            CollectionView collectionView = (CollectionView) CollectionViewSource.GetDefaultView((object) this.lvJobInstances.ItemsSource);
            collectionView.GroupDescriptions.Clear();
            collectionView.GroupDescriptions.Add((GroupDescription) new PropertyGroupDescription(HiddenStrings.awx.mmj(), (IValueConverter) new RelativeDateValueConverter()));
            collectionView.SortDescriptions.Clear();
            collectionView.SortDescriptions.Add(new SortDescription(HiddenStrings.awx.mnp(), ListSortDirection.Ascending));
          }
        }), DispatcherPriority.Background);
      }
      catch (Exception ex)
      {
        // Any failure outside the per-row try blocks ends the load, and only the exception message
        // is logged.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.muy(), ex.Message);
      }
      // Placed after the catch so the flag is restored whether or not the load succeeded.
      this.firstInstance = true;
    }

    private void HomePage_Loaded(object sender, RoutedEventArgs e)
    {
      // _generating stops a second load from starting while one is still running, for example when the
      // page is revisited. It is set back to true only after the background load finishes.
      if (!this._generating)
        return;
      this._generating = false;
      // Keeps the panels the list views had at load time, so they can be put back later.
      this.itemPanelTemplate = this.lvJobs.ItemsPanel;
      this.ItemsPanelTemplate = this.lvJobInstances.ItemsPanel;
      // Setting each toggle to true and then false raises its Checked and then its Unchecked
      // event, leaving both toggles unchecked after their handlers have run once each.
      this.tglWideView.IsChecked = new bool?(true);
      this.tglWideView.IsChecked = new bool?(false);
      this.tglLogView.IsChecked = new bool?(true);
      this.tglLogView.IsChecked = new bool?(false);
      // The job list loads on a background task; ContinueWith runs after it whether the task
      // finished or threw, so _generating is always restored.
      Task.Factory.StartNew((Action) (() => this.LoadJobTaskInstanceCollection(string.Empty))).ContinueWith((Action<Task>) (T =>
      {
        this.Dispatcher.Invoke(new Action(() =>
        {
          // Selects the first job only when the list exists and has items, so an empty list leaves
          // nothing selected.
          if (this.lvJobs != null && this.lvJobs.Items.Count > 0)
            this.lvJobs.SelectedItem = this.lvJobs.Items[0];
          this._generating = true;
        }));
      }));
      Window mainWindow = System.Windows.Application.Current.MainWindow;
    }

    private void MouseButtonHandlerOne(object sender, MouseButtonEventArgs e)
    {
    }

    private void MouseButtonHandlerTwo(object sender, MouseButtonEventArgs e)
    {
    }

    private void MouseButtonHandlerThree(object sender, MouseButtonEventArgs e)
    {
    }

    /// <summary>
    /// isCancelled only restores the default panel; otherwise the job list is reloaded and the
    /// selected job goes through DoAction with runRequires false, so its saved settings decide
    /// whether a run starts.
    /// </summary>
    public void Reload(bool isCancelled, bool isNewTask)
    {
      try
      {
        // The selection is read before the reload, which can replace the list's items.
        JobListItem selectedItem = this.lvJobs.SelectedItem as JobListItem;
        // Collapsing the row and putting defaultPanel back restores the default panel before any reload.
        this.headerRow.Height = new GridLength(0.0d);
        this.workArea.Children.Clear();
        this.workArea.Children.Add((UIElement) this.defaultPanel);
        if (isCancelled)
          return;
        if (isNewTask)
          this.LoadJobTaskInstanceCollection(string.Empty);
        else
          this.LoadJobTaskInstanceCollection(selectedItem.JobName);
        this.DoAction(false, false, (JobListItem) null);
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.muw(), ex.Message);
      }
    }

    /// <summary>
    /// Only restores the default panel; selectedItem is not read.
    /// </summary>
    public void ReloadRetryJob(JobListItem selectedItem)
    {
      try
      {
        this.headerRow.Height = new GridLength(0.0d);
        this.workArea.Children.Clear();
        this.workArea.Children.Add((UIElement) this.defaultPanel);
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.muv(), ex.Message);
      }
    }

    public void StartNewJob(string jobType)
    {
    }

    /// <summary>
    /// A null run list selects one title and any list, even an empty one, selects the other.
    /// </summary>
    public void ShowActivity(JobInstanceListItem detail, List<JobInstanceListItem> jobInstances)
    {
      if (jobInstances == null)
        this.txtInfoTitle.Text = HiddenStrings.awx.mus();
      else
        this.txtInfoTitle.Text = HiddenStrings.awx.mnu();
      try
      {
        this.axs.Visibility = Visibility.Visible;
        this.xJtR7Z.Visibility = Visibility.Visible;
        // The message is built from fixed text around the run's start time as given by
        // DateTime.ToString under the current culture.
        this.txtInfoMessage.Text = HiddenStrings.awx.mut() + detail.StartTime.ToString() + HiddenStrings.awx.mdg();
        // The run list is kept on txtPageHeader so the run details can be reached again from there.
        this.txtPageHeader.Tag = (object) jobInstances;
        // The work area holds only the new frame, replacing whatever view was shown before.
        this.workArea.Children.Clear();
        Frame frame = new Frame();
        frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
        frame.Margin = new Thickness(0.0d, 0.0d, 0.0d, 10.0d);
        object page;
        // Types with the mqe prefix get the FSJobInstancePage view; every other type, including
        // backup jobs, gets SPJobInstancePage.
        if (detail.JobType.StartsWith(HiddenStrings.awx.mqe()))
          page = new FSJobInstancePage(detail);
        else
          page = new SPJobInstancePage(detail);
        frame.Navigate((object) page);
        this.workArea.Children.Add((UIElement) frame);
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.muu(), ex.Message);
      }
    }

    public void ShowActivity(string jobName, string activityLogPath, string startTime)
    {
    }

    private void EditButton_Click(object sender, RoutedEventArgs e)
    {
      this.EditJob((JobListItem) null);
    }

    public void Launch(int toolType, int templateType, string templateName)
    {
    }

    /// <summary>
    /// jlist is used when given; otherwise the list's selected job is edited. A null selection
    /// throws on the next lines and is logged.
    /// </summary>
    private void EditJob(JobListItem jlist = null)
    {
      try
      {
        this.axs.Visibility = Visibility.Collapsed;
        this.xJtR7Z.Visibility = Visibility.Visible;
        JobListItem jobListItem = jlist;
        if (jobListItem == null)
          jobListItem = this.lvJobs.SelectedItem as JobListItem;
        JobListItem jobListItem1 = jobListItem;
        string jobType1 = jobListItem1.JobType;
        // The page passes itself to each wizard as the template manager.
        this.templateManager = (ITemplateManager) this;
        // Export-type jobs (two prefixes) use the export wizard. Their settings are saved with
        // CreatedThroughReimportFeature false before the wizard opens, so that flag is cleared
        // even if the wizard is cancelled.
        if (jobListItem1.JobType.StartsWith(HiddenStrings.awx.mog()) || jobListItem1.JobType.StartsWith(HiddenStrings.awx.moh()))
        {
          Pelvera.XPlica.IWizardManager taskWizardManager = (Pelvera.XPlica.IWizardManager) new Pelvera.XPlica.UIManagement.Wizards.TaskWizardManager();
          Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(jobListItem1.JobName, HiddenStrings.awx.mqn());
          taskSettings.CreatedThroughReimportFeature = false;
          ((Pelvera.DMS.TaskBase) taskSettings).Save(false);
          taskWizardManager.TaskName = jobListItem1.JobName;
          taskWizardManager.TaskType = jobListItem1.JobType;
          taskWizardManager.ISNewTask = false;
          taskWizardManager.TemplateMgr = this.templateManager;
          taskWizardManager.ApplicationPath = Pelvera.XPlica.TaskManagerBase.CommonUserDataPath;
          // A result other than OK leaves the job untouched here, with no refresh and no run.
          if (taskWizardManager.ShowWizard() != System.Windows.Forms.DialogResult.OK)
            return;
          Pelvera.XPlica.TaskManagerBase taskManagerBase = new Pelvera.XPlica.TaskManagerBase();
          this.GetTaskListProperties(jobListItem1.JobName, jobListItem1.JobType);
          // After editing, the job is passed to DoAction with runRequires false, so it starts only
          // if the saved settings ask for a run.
          this.DoAction(false, false, (JobListItem) null);
        }
        else if (jobListItem1.JobType.StartsWith(HiddenStrings.awx.mqe()))
        {
          IWizard wizard = (IWizard) new WizardBase();
          // Two settings objects are created for the same job, one with a fixed type and one with
          // the job's own type; only the second is changed and saved.
          Pelvera.Dockit.Importing.Model.TaskSettings taskSettings1 = new Pelvera.Dockit.Importing.Model.TaskSettings(jobListItem1.JobName, HiddenStrings.awx.mqn());
          Pelvera.Dockit.Importing.Model.TaskSettings taskSettings2 = new Pelvera.Dockit.Importing.Model.TaskSettings(jobListItem1.JobName, jobListItem1.JobType);
          string taskType = ((Pelvera.DMS.TaskBase) taskSettings1).TaskType;
          ((Pelvera.DMS.TaskBase) taskSettings2).CreatedThroughReimportFeature = false;
          ((Pelvera.DMS.TaskBase) taskSettings2).Save(false);
          wizard.TaskName = jobListItem1.JobName;
          wizard.TaskType = jobListItem1.JobType;
          wizard.TemplateMgr = this.templateManager;
          wizard.ApplicationPath = TaskManager.CommonUserDataPath;
          if (wizard.ShowWizard() != System.Windows.Forms.DialogResult.OK)
            return;
          // Uses the name and type read back from the wizard rather than from the list item.
          this.GetTaskListProperties(wizard.TaskName, wizard.TaskType);
          this.DoAction(true, false, (JobListItem) null);
        }
        else
        {
          // Types matching none of the three prefixes are not editable and the method returns
          // without showing anything.
          if (!jobListItem1.JobType.StartsWith(HiddenStrings.awx.mqf()))
            return;
          Pelvera.Dockit.AllList.IWizardManager wizardManager = (Pelvera.Dockit.AllList.IWizardManager) new Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardManager();
          wizardManager.IsNewTask = false;
          wizardManager.TaskName = jobListItem1.JobName;
          wizardManager.TaskType = jobListItem1.JobType;
          wizardManager.TemplateMgr = this.templateManager;
          wizardManager.ApplicationPath = Pelvera.Dockit.AllList.TaskManagerBase.CommonUserDataPath;
          if (wizardManager.ShowWizard() != System.Windows.Forms.DialogResult.OK)
            return;
          this.GetTaskListProperties(wizardManager.TaskName, wizardManager.TaskType);
          this.DoAction(false, false, (JobListItem) null);
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.mur(), ex.Message);
      }
    }

    /// <summary>
    /// Runs a job: FavoriteItem is used when given, otherwise the selected job. runRequires true
    /// forces a run; false lets the job's saved IsRunRequires decide. The eval checks run first,
    /// and only a Yes result goes on to start anything.
    /// </summary>
    public void DoAction(bool doesValidated, bool runRequires = false, JobListItem FavoriteItem = null)
    {
      try
      {
        object server = null;
        bool flag1 = true;
        JobListItem jobListItem = FavoriteItem;
        if (jobListItem == null)
          jobListItem = this.lvJobs.SelectedItem as JobListItem;
        JobListItem jobListItem1 = jobListItem;
        Pelvera.Dockit.Importing.Model.TaskSettings taskSettings = new Pelvera.Dockit.Importing.Model.TaskSettings(jobListItem1.JobName, jobListItem1.JobType);
        System.Windows.Forms.DialogResult dialogResult = System.Windows.Forms.DialogResult.None;
        // The purchase text shown in the eval messages depends on the license type compared
        // without regard to case.
        string str = HiddenStrings.awx.mtq();
        if (!string.Equals(Product.LicenseType, HiddenStrings.awx.mtr(), StringComparison.InvariantCultureIgnoreCase))
          str = HiddenStrings.awx.mts();
        // The file-import limit is checked before the eval period, so when both apply only the
        // import-limit message is shown.
        if (!EvalRestrictor.CanAllowFileImport)
        {
          int num = (int) System.Windows.Forms.MessageBox.Show(HiddenStrings.awx.mnx() + EvalRestrictor.MaximumAllowedFilesCount.ToString() + HiddenStrings.awx.mny() + Product.EvalTotalPeriod.ToString() + HiddenStrings.awx.mnz() + str + HiddenStrings.awx.moa(), HiddenStrings.awx.mob(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
          dialogResult = System.Windows.Forms.DialogResult.No;
        }
        else if (Product.IsEvalPeriodExpired)
        {
          // Counts days including the start day: an eval started on the 1st and checked on the
          // 10th gives 9 + 1 = 10. The start date is parsed with the invariant culture; an
          // unparsable date throws and is logged by the outer catch.
          int num2 = DateTime.Today.Date.Subtract(DateTime.Parse(ProductStatisticsManager.EvalStartedDate, (IFormatProvider) CultureInfo.InvariantCulture)).Days + 1;
          int num3 = (int) System.Windows.Forms.MessageBox.Show(HiddenStrings.awx.mtt() + num2.ToString() + HiddenStrings.awx.mtu() + Product.EvalTotalPeriod.ToString() + HiddenStrings.awx.mnz() + str + HiddenStrings.awx.moa(), HiddenStrings.awx.mob(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
          LogService.ActiveLogWriter.WriteError(new Guid(), HiddenStrings.awx.mow(), HiddenStrings.awx.mtv(), new string[1]
          {
            HiddenStrings.awx.mtw()
          });
          dialogResult = System.Windows.Forms.DialogResult.No;
        }
        else
          dialogResult = System.Windows.Forms.DialogResult.Yes;
        if (dialogResult == System.Windows.Forms.DialogResult.Yes)
        {
          // A job that also exists as a scheduled task is started through the scheduler, not as a
          // process, and is not added to arrayList.
          if (new QuanoVex.ScheduleTaskSettings().IsTaskExists(jobListItem1.JobName))
          {
            if (IsScheduledTaskRunning(jobListItem1.JobName))
            {
              int num = (int) System.Windows.Forms.MessageBox.Show(HiddenStrings.awx.mtx() + jobListItem1.JobName + HiddenStrings.awx.mty(), HiddenStrings.awx.mtz(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            }
            else
            {
              try
              {
                // The scheduler object is created from its ProgID and used through late binding:
                // one property is set and then a method is called with the job name.
                server = Activator.CreateInstance(Type.GetTypeFromProgID(HiddenStrings.awx.mua()));
                NewLateBinding.LateSet(server, (Type) null, HiddenStrings.awx.mub(), new object[1]
                {
                  (object) HiddenStrings.awx.muc()
                }, (string[]) null, (Type[]) null);
                NewLateBinding.LateCall(server, (Type) null, HiddenStrings.awx.mud(), new object[1]
                {
                  (object) jobListItem1.JobName
                }, (string[]) null, (Type[]) null, (bool[]) null, true);
              }
              catch (Exception ex)
              {
                LogService.ActiveLogWriter.WriteError(new Guid(), HiddenStrings.awx.mow(), HiddenStrings.awx.mue(), new string[1]
                {
                  ex.Message
                });
              }
              finally
              {
                // Clears the local reference whether or not the call succeeded.
                server = (object) null;
              }
            }
          }
          else if (this.arrayList.Contains((object) jobListItem1.JobName))
          {
            int num = (int) System.Windows.Forms.MessageBox.Show(HiddenStrings.awx.muf() + jobListItem1.JobName + HiddenStrings.awx.mug(), HiddenStrings.awx.mtz(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
          }
          else
          {
            doesValidated = true;
            // Both user strings default to the current domain and user names; the branches below
            // replace them with names from the job's saved settings.
            string str1 = Environment.UserDomainName + HiddenStrings.awx.mda() + Environment.UserName;
            string str2 = Environment.UserDomainName + HiddenStrings.awx.mda() + Environment.UserName;
            // The branch is picked from the job-type prefix or, in each case, a job-name prefix. A
            // job matching none keeps the default strings and flag1 stays true, so it is started.
            if (jobListItem1.JobType.StartsWith(HiddenStrings.awx.mqe()) || jobListItem1.JobName.StartsWith(HiddenStrings.awx.mqu()))
            {
              Pelvera.Dockit.Importing.Model.TaskSettings importTaskSettings = new Pelvera.Dockit.Importing.Model.TaskSettings(jobListItem1.JobName, HiddenStrings.awx.mqn());
              if (!runRequires)
                flag1 = ((Pelvera.DMS.TaskBase) importTaskSettings).IsRunRequires;
              // The destination text depends on whether the site's credentials are saved, with a
              // different fixed prefix for each case.
              if (importTaskSettings.Site.SaveCredentials)
                str2 = HiddenStrings.awx.muh() + importTaskSettings.Site.DomainUserName;
              else
                str2 = HiddenStrings.awx.mui() + importTaskSettings.Site.DomainUserName;
            }
            else if (jobListItem1.JobType.StartsWith(HiddenStrings.awx.mog()) || jobListItem1.JobName.StartsWith(HiddenStrings.awx.moh()))
            {
              Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings1 = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(jobListItem1.JobName, HiddenStrings.awx.mqn());
              if (!runRequires)
                flag1 = taskSettings1.IsRunRequires;
              // Export jobs describe both ends: str1 for the source site and str2 for the
              // destination, each marked by whether its credentials are saved.
              if (taskSettings1.SourceSite.SaveCredential)
                str1 = string.Format(HiddenStrings.awx.muj(), (object) HiddenStrings.awx.muh(), (object) taskSettings1.SourceSite.UserContextName);
              else
                str1 = string.Format(HiddenStrings.awx.muj(), (object) HiddenStrings.awx.mui(), (object) taskSettings1.SourceSite.UserContextName);
              if (taskSettings1.DestinationSite.SaveCredential)
                str2 = string.Format(HiddenStrings.awx.muj(), (object) HiddenStrings.awx.muh(), (object) taskSettings1.DestinationSite.UserContextName);
              else
                str2 = string.Format(HiddenStrings.awx.muj(), (object) HiddenStrings.awx.mui(), (object) taskSettings1.DestinationSite.UserContextName);
            }
            else if (jobListItem1.JobType.StartsWith(HiddenStrings.awx.mqf()) || jobListItem1.JobName.StartsWith(HiddenStrings.awx.mrc()))
            {
              Pelvera.Dockit.AllList.Updating.Model.TaskSettings taskSettings1 = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(jobListItem1.JobName, jobListItem1.JobType);
              if (!runRequires)
                flag1 = taskSettings1.IsRunRequires;
              // This type always uses the same fixed prefix, whatever the credential setting.
              str2 = string.Format(HiddenStrings.awx.muk(), (object) HiddenStrings.awx.mui(), (object) taskSettings1.DestinationSite.UserContextName);
            }
            // When the settings do not require a run, nothing is started and arrayList is left
            // unchanged.
            if (flag1)
            {
              Process process = new Process();
              // EnableRaisingEvents must be true for Exited to be raised, which is how
              // RefreshAfterJobExit is reached when the job ends.
              process.Exited += new EventHandler(this.JobProcess_Exited);
              process.EnableRaisingEvents = true;
              process.StartInfo.FileName = System.Windows.Forms.Application.StartupPath + HiddenStrings.awx.mul();
              // Export jobs pass both user strings with their labels; all other jobs pass only the
              // destination string.
              if (jobListItem1.JobType.StartsWith(HiddenStrings.awx.mog()) || jobListItem1.JobName.StartsWith(HiddenStrings.awx.moh()))
                process.StartInfo.Arguments = string.Format(HiddenStrings.awx.mum(), (object) jobListItem1.JobName, (object) jobListItem1.JobType, (object) HiddenStrings.awx.mun(), (object) str1, (object) HiddenStrings.awx.muo(), (object) str2);
              else
                process.StartInfo.Arguments = string.Format(HiddenStrings.awx.mup(), (object) jobListItem1.JobName, (object) jobListItem1.JobType, (object) str2);
              process.StartInfo.Verb = HiddenStrings.awx.muq();
              process.Start();
              // The job is recorded with its process after Start succeeds; a failed start throws
              // before this and is logged.
              this.AddTaskToRunningList(jobListItem1.JobName, process);
            }
          }
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.mtv(), ex.Message);
      }
    }

    /// <summary>
    /// Returns null when the type matches neither prefix group. The category falls back to a fixed
    /// string for export jobs only, and the owner argument is always empty.
    /// </summary>
    private TaskListProperties GetTaskListProperties(string taskName, string taskType)
    {
      TaskListProperties taskListProperties1 = (TaskListProperties) null;
      string str1 = string.Empty;
      string str2 = string.Empty;
      string str3 = string.Empty;
      string str4 = string.Empty;
      Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings1 = null;
      if (taskType.StartsWith(HiddenStrings.awx.mog()) || taskType.StartsWith(HiddenStrings.awx.moh()))
      {
        Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings2 = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(taskName, taskType);
        if (taskSettings2 != null)
        {
          if (!string.IsNullOrEmpty(taskSettings2.Category))
            str1 = taskSettings2.Category;
          else
            str1 = HiddenStrings.awx.mnh();
          string sourceTaskName = ((Pelvera.DMS.TaskBase) taskSettings2).SourceTaskName.Trim();
          string str5 = taskSettings2.Description;
          string totalItemsProcessed = ((Pelvera.DMS.TaskBase) taskSettings2).TotalItemsProcessed;
          // The processed text is the file count and folder count, each followed by a fixed
          // string.
          string str6 = ((Pelvera.DMS.TaskBase) taskSettings2).TotalFilesProcessed + HiddenStrings.awx.mto() + ((Pelvera.DMS.TaskBase) taskSettings2).TotalFoldersProcessed + HiddenStrings.awx.mtp();
          taskListProperties1 = new TaskListProperties(((Pelvera.DMS.TaskBase) taskSettings2).TaskName, ((Pelvera.DMS.TaskBase) taskSettings2).TaskType, str5, str4, ((Pelvera.DMS.TaskBase) taskSettings2).CreatedOn, ((Pelvera.DMS.TaskBase) taskSettings2).LastModified, str6, ((Pelvera.DMS.TaskBase) taskSettings2).TotalDataTransferred, ((Pelvera.DMS.TaskBase) taskSettings2).TotalFilesProcessed, ((Pelvera.DMS.TaskBase) taskSettings2).TotalFoldersProcessed, str1, false, taskSettings2.IsRunRequires, taskSettings2.IsScheduleTask, false);
          return taskListProperties1;
        }
      }
      else if (taskType.StartsWith(HiddenStrings.awx.mqe()) || taskType.StartsWith(HiddenStrings.awx.mqu()))
      {
        Pelvera.Dockit.Importing.Model.TaskSettings taskSettings2 = new Pelvera.Dockit.Importing.Model.TaskSettings(taskName, taskType);
        if (taskSettings2 != null)
        {
          string description = ((Pelvera.DMS.TaskBase) taskSettings2).Description;
          string str5 = ((Pelvera.DMS.TaskBase) taskSettings2).TotalItemsProcessed;
          string str6 = ((Pelvera.DMS.TaskBase) taskSettings2).TotalFilesProcessed + HiddenStrings.awx.mto() + ((Pelvera.DMS.TaskBase) taskSettings2).TotalFoldersProcessed + HiddenStrings.awx.mtp();
          taskListProperties1 = new TaskListProperties(((Pelvera.DMS.TaskBase) taskSettings2).TaskName, ((Pelvera.DMS.TaskBase) taskSettings2).TaskType, description, str4, ((Pelvera.DMS.TaskBase) taskSettings2).CreatedOn, ((Pelvera.DMS.TaskBase) taskSettings2).LastModified, str6, ((Pelvera.DMS.TaskBase) taskSettings2).TotalDataTransferred, ((Pelvera.DMS.TaskBase) taskSettings2).TotalFilesProcessed, ((Pelvera.DMS.TaskBase) taskSettings2).TotalFoldersProcessed, str1, false, ((Pelvera.DMS.TaskBase) taskSettings2).IsRunRequires, ((Pelvera.DMS.TaskBase) taskSettings2).IsScheduleTask, false);
          return taskListProperties1;
        }
      }
      return taskListProperties1;
    }

    /// <summary>
    /// Returns an empty list when the job is not scheduled or its schedule settings cannot be
    /// loaded; otherwise three entries in the order next run, last run, description.
    /// </summary>
    private List<PropertyInfo> GetScheduleProperties(string TaskName)
    {
      List<PropertyInfo> propertyInfoList = new List<PropertyInfo>();
      QuanoVex.ScheduleTaskSettings scheduleTaskSettings = new QuanoVex.ScheduleTaskSettings();
      if (scheduleTaskSettings.IsTaskExists(TaskName))
      {
        QuanoVex.ScheduleTaskSettings settings = scheduleTaskSettings.LoadScheduleSettings(TaskName);
        if (settings != null)
        {
          propertyInfoList.Add(new PropertyInfo(HiddenStrings.awx.mtl(), settings.NextRunTime));
          propertyInfoList.Add(new PropertyInfo(HiddenStrings.awx.mtm(), settings.LastRunTime));
          propertyInfoList.Add(new PropertyInfo(HiddenStrings.awx.mtn(), settings.ScheduleTaskDescription));
        }
      }
      return propertyInfoList;
    }

    private void RunButton_Click(object sender, RoutedEventArgs e)
    {
      // The Run button forces a run regardless of the job's saved IsRunRequires.
      this.DoAction(false, true, (JobListItem) null);
    }

    /// <summary>
    /// Process.Exited is raised on a thread-pool thread, so the refresh is marshalled to the UI
    /// thread when needed; Invoke waits for it to finish.
    /// </summary>
    private void JobProcess_Exited(object sender, EventArgs e)
    {
      if (!this.Dispatcher.CheckAccess())
      {
        this.Dispatcher.Invoke((Delegate) new Action(this.RefreshAfterJobExit), new object[0]);
      }
      else
      {
        this.RefreshAfterJobExit();
      }
    }

    private void RefreshAfterJobExit()
    {
      try
      {
        // The history and folders are rescanned only when bak returns false. The arrayList cleanup below
        // runs either way.
        if (!this.IsTaskRunningInList())
        {
          this.ScanTaskFolders();
          object selectedInstance = this.lvJobInstances.SelectedItem;
          // The history reload runs on a background task because LoadJobInstances marshals each
          // control change back through the Dispatcher itself.
          Task.Factory.StartNew((Action) (() => this.LoadJobInstances())).ContinueWith((Action<Task>) (T => this.Dispatcher.Invoke(new Action(() =>
          {
            this.txtInstanceCount.Visibility = Visibility.Visible;
            this.txtInstanceCount.Text = this.JobInstanceItemCollection.Count.ToString() + HiddenStrings.awx.mno();
            this.progressBarInstanceCollection.Visibility = Visibility.Collapsed;
            this.instanceListBorder.Visibility = Visibility.Visible;
          }))));
        }
        // The cleanup returns early when arrayList is empty.
        if (this.arrayList.Count <= 0)
          return;
        string str = this.arrayList[0].ToString();
        // Clearing removes every name, not only the finished job's, so after this every job passes
        // the arrayList check in DoAction.
        this.arrayList.Clear();
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.mtk(), ex.Message);
      }
    }

    /// <summary>
    /// Subscribes to task history events for each task folder that holds a settings file. A missing
    /// tasks folder returns with nothing subscribed.
    /// </summary>
    private void ScanTaskFolders()
    {
      string empty1 = string.Empty;
      string empty2 = string.Empty;
      try
      {
        if (!Directory.Exists(TaskManager.TasksFolderPath))
          return;
        foreach (string path in Directory.GetDirectories(TaskManager.TasksFolderPath))
        {
          // The task name is the text after the last separator in the path; a path without one
          // gives LastIndexOf -1, so the whole path is used.
          empty1 = path.Substring(path.LastIndexOf(HiddenStrings.awx.mda()) + 1);
          if (File.Exists(Pelvera.DMS.TaskBase.GetTaskSettingsFile(empty1)))
          {
            empty2 = HiddenStrings.awx.mqn();
            // Every task found is subscribed with the same fixed type string, whatever its real
            // job type.
            this.SubscribeTaskHistoryEvent(empty1, empty2);
          }
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(HiddenStrings.awx.mmy(), HiddenStrings.awx.mtj(), ex.Message);
      }
    }
  }
}
