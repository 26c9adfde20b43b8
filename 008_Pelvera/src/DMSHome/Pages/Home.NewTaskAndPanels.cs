/*
 * Drives the page's job screens in response to user actions: starting new tasks through one of
 * three wizard families, re-importing the errors of a previous run, and switching the work area
 * between the default panel and framed pages. Most handlers follow one pattern. They toggle axs,
 * xJtR7Z, pageHeader and headerRow, clear workArea, and then add either defaultPanel or a Frame
 * hosting NewProcessContent or JobInstancesPage. txtPageHeader.Tag carries state between handlers:
 * the new-task handler sets it to null, Retry stores jobInstances, and the history handlers store
 * selectedJobs. Back_MouseDown reads that Tag to rebuild the matching page. Jobs are refreshed or
 * run through DoAction, and the side-panel handlers keep detailsColumn, the properties panel and
 * the header colours in step.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Navigation;
using DMSHome;
using Pelvera.DMS;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.UIManagement.Wizard;
using GridView = System.Windows.Controls.GridView;

namespace DMSHome.Pages
{
  public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged
  {
    #region Override methods.

    #region LaunchNewTask

    /// <summary>
    /// starts new task  with the specified task type
    /// </summary>
    /// <param name="taskType"></param>
    /// <param name="subTaskType"></param>
    public void LaunchNewTask(string taskType, string subTaskType)
    {
      // Any exception escaping a case, including one thrown while constructing or showing a
      // wizard, is written to ErrorLog with the thread and activity names instead of propagating
      // to the caller.
      try
      {
        // taskType selects one of three wizard families, and a type that matches no case does
        // nothing. Only the AllList wizard also receives subTaskType.
        switch (taskType)
        {
          case "Dockit.Export":
          case "Dockit.XPlica":
          case "Dockit.Import":
            // All three Dockit types share WizardBase. It is set up as a new, unnamed task under
            // the common user data path before it is shown, and its TaskName is read back
            // afterwards for ShowActivity.
            IWizard newDockITExportWizard = null;
            newDockITExportWizard = new Pelvera.Dockit.UIManagement.Wizard.WizardBase();
            newDockITExportWizard.TaskName = "";
            newDockITExportWizard.TaskType = taskType;
            newDockITExportWizard.ISNewTask = true;
            newDockITExportWizard.ApplicationPath = Pelvera.DMS.TaskManager.CommonUserDataPath;
            // Only an OK result changes the page; any other result leaves the work area and the
            // job list as they were.
            if (newDockITExportWizard.ShowWizard() == System.Windows.Forms.DialogResult.OK)
            {
              try
              {
                // Hides axs, xJtR7Z and the page header, and collapses headerRow to zero height,
                // returning the page to its plain default-panel layout before the new task's
                // activity is shown.
                this.workArea.Children.Clear();
                this.axs.Visibility = Visibility.Collapsed;
                this.xJtR7Z.Visibility = Visibility.Collapsed;
                this.headerRow.Height = new GridLength(0.0);
                this.pageHeader.Visibility = Visibility.Collapsed;
                // The panel is cleared again right before defaultPanel is added, so defaultPanel is never added
                // twice, since an element can have only one parent.
                this.workArea.Children.Clear();
                this.workArea.Children.Add((UIElement)this.defaultPanel);
                this.ShowActivity(newDockITExportWizard.TaskName, string.Empty, string.Empty);
              }
              catch (Exception ex)
              {
                // A failure while switching panels is logged through LogService rather than
                // ErrorLog. Execution then continues to DoAction, so the job list is still
                // reloaded.
                LogService.ActiveLogWriter.WriteError(new Guid(), this.cMSGThreadName, this.cActivityName, new string[2]
                {
                  this.cActivityName,
                  ex.Message
                });
              }
              // The same call the Refresh menu item makes in jobAddICm_Click, reloading the job
              // list after the wizard closes with OK.
              this.DoAction(false, false, (JobListItem)null);
              break;
            }
            break;
          case "Dockit.XPlica.DMS":
          case "XPlica.DMS":
            // The XPlica DMS types use their own wizard manager; its setup and the OK path mirror
            // the Dockit case above.
            Pelvera.XPlica.IWizardManager xplicaWizardManager = null;
            xplicaWizardManager = new Pelvera.XPlica.UIManagement.Wizards.TaskWizardManager();
            xplicaWizardManager.TaskName = string.Empty;
            xplicaWizardManager.TaskType = taskType;
            xplicaWizardManager.ApplicationPath = Pelvera.DMS.TaskManager.CommonUserDataPath;
            xplicaWizardManager.ISNewTask = true;
            if (xplicaWizardManager.ShowWizard() == System.Windows.Forms.DialogResult.OK)
            {
              try
              {
                this.workArea.Children.Clear();
                this.axs.Visibility = Visibility.Collapsed;
                this.xJtR7Z.Visibility = Visibility.Collapsed;
                this.headerRow.Height = new GridLength(0.0);
                this.pageHeader.Visibility = Visibility.Collapsed;
                this.workArea.Children.Clear();
                this.workArea.Children.Add((UIElement)this.defaultPanel);
                this.ShowActivity(xplicaWizardManager.TaskName, string.Empty, string.Empty);
              }
              catch (Exception ex)
              {
                LogService.ActiveLogWriter.WriteError(new Guid(), this.cMSGThreadName, this.cActivityName, new string[2]
                {
                  this.cActivityTypeName,
                  ex.Message
                });
              }
              this.DoAction(false, false, (JobListItem)null);
              break;
            }
            break;
          case "Dockit.DMS":
          case "Dockit.AllList":
            // Dockit.DMS and Dockit.AllList use the AllList wizard manager, the only one given
            // subTaskType; the OK path matches the other two cases.
            Pelvera.Dockit.AllList.IWizardManager wizardManager = null;
            wizardManager = new Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardManager();
            wizardManager.TaskName = string.Empty;
            wizardManager.TaskType = taskType;
            wizardManager.SubTaskType = subTaskType;
            wizardManager.ApplicationPath = Pelvera.DMS.TaskManager.CommonUserDataPath;
            wizardManager.IsNewTask = true;
            if (wizardManager.ShowWizard() == System.Windows.Forms.DialogResult.OK)
            {
              try
              {
                this.workArea.Children.Clear();
                this.axs.Visibility = Visibility.Collapsed;
                this.xJtR7Z.Visibility = Visibility.Collapsed;
                this.headerRow.Height = new GridLength(0.0);
                this.pageHeader.Visibility = Visibility.Collapsed;
                this.workArea.Children.Clear();
                this.workArea.Children.Add((UIElement)this.defaultPanel);
                this.ShowActivity(wizardManager.TaskName, string.Empty, string.Empty);
              }
              catch (Exception ex)
              {
                LogService.ActiveLogWriter.WriteError(new Guid(), this.cMSGThreadName, this.cActivityName, new string[2]
                {
                  this.cActivityTypeName,
                  ex.Message
                });
              }
              this.DoAction(false, false, (JobListItem)null);
              break;
            }
            break;
        }
      }
      catch (Exception ex)
      {
        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(this.cMSGThreadName, this.cActivityName, ex.Message);
      }
    }
    #endregion
    #endregion

    #region Newly Added Methods

    #region LaunchNewTask

    /// <summary>
    /// Launching New Task
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void LaunchNewTask(object sender, RoutedEventArgs e)
    {
      this.axs.Visibility = Visibility.Collapsed;
      this.xJtR7Z.Visibility = Visibility.Collapsed;
      this.pageHeader.Visibility = Visibility.Visible;
      // A null Tag tells Back_MouseDown to recreate NewProcessContent when the user goes back from
      // a later screen.
      this.txtPageHeader.Tag = (object)null;
      this.txtPageHeader.Text = "Choose your migration strategy";
      this.headerRow.Height = new GridLength(50.0);
      this.workArea.Children.Clear();
      // The chooser is hosted in a fresh Frame with its navigation UI hidden and a 10-unit bottom
      // margin, the same setup Back_MouseDown, MakeDataChanges and jobAddICm_Click use.
      // NewProcessContent receives this page.
      Frame frame = new Frame();
      frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
      ((FrameworkElement)frame).Margin = new Thickness(0.0, 0.0, 0.0, 10.0);
      NewProcessContent newProcessContent = new NewProcessContent(this);
      frame.Content = (object)newProcessContent;
      this.workArea.Children.Add((UIElement)frame);
    }
    #endregion

    #region Retry
    /// <summary>
    /// Retry
    /// </summary>
    /// <param name="jobInstances"></param>
    /// <param name="FavoriteItem"></param>
    /// <param name="detail"></param>
    public void Retry(JobInstanceListItem detail, List<JobInstanceListItem> jobInstances, JobListItem FavoriteItem = null)
    {
      try
      {
        // An explicit FavoriteItem takes precedence; otherwise the job selected in lvJobs is used.
        JobListItem jobListItem = FavoriteItem ?? this.lvJobs.SelectedItem as JobListItem;
        string path1 = detail.ActivityLogPath;
        long count = 0;
        // string.Format joins the folder and the file name with no separator, so ActivityLogPath
        // must already end with one. When the check returns false, the method returns without any
        // message; otherwise count is filled by the same call.
        if (!Pelvera.DMS.TaskManager.IsActivityErrorsAndUnProcessedItems(string.Format("{0}{1}", (object)path1, (object)"XPlica.cds"), out count))
          return;
        // A zero count only shows an information box and leaves the page unchanged.
        if (count == 0L)
        {
          int num = (int)System.Windows.MessageBox.Show("Previous job does not have any error.", "Re-import", MessageBoxButton.OK, MessageBoxImage.Asterisk);
        }
        else
        {
          // Builds a job type with exactly one ReImport_ prefix by stripping the nine-character
          // prefix first when it is present. For example, both Dockit.Import and
          // ReImport_Dockit.Import give ReImport_Dockit.Import.
          string str = "ReImport_" + (jobListItem.JobType.StartsWith("ReImport_") ? jobListItem.JobType.Substring(9) : jobListItem.JobType);
          string jobName = jobListItem.JobName;
          // Storing jobInstances in the Tag lets Back_MouseDown rebuild a JobInstancesPage from
          // the same list. axs and xJtR7Z are then shown together with the confirmation text built
          // from the instance's start time.
          this.txtPageHeader.Tag = (object)jobInstances;
          this.axs.Visibility = Visibility.Visible;
          this.xJtR7Z.Visibility = Visibility.Visible;
          this.txtInfoMessage.Text = "Are you sure you want to re-import " + detail.StartTime.ToString() + "?";
        }
      }
      catch (Exception ex)
      {
        // Any failure is reported to the user in a message box that includes the exception text,
        // rather than being logged.
        int num = (int)System.Windows.MessageBox.Show("An unknown error occurred :" + ex.Message, "Re-import", MessageBoxButton.OK, MessageBoxImage.Hand);
      }
    }
    #endregion
    #endregion

    private void jobNamesListbox_MouseDown(object sender, MouseButtonEventArgs e)
    {
    }

    private void ListItem_MouseDoubleClick(object sender, MouseButtonEventArgs e)
    {
      // Index 0 is the jobs tab, where a double-click edits the selected job. On the other tab,
      // the double-click opens the activity view of the selected job instance, passing no instance
      // list.
      if (this.tabJobsAndHistory.SelectedIndex == 0)
      {
        JobListItem jobListItem = this.lvJobs.SelectedItem as JobListItem;
        this.EditJob(jobListItem);
        return;
      }
      this.axs.Visibility = Visibility.Collapsed;
      this.xJtR7Z.Visibility = Visibility.Collapsed;
      this.pageHeader.Visibility = Visibility.Collapsed;
      this.infoPanel.Visibility = Visibility.Collapsed;
      this.headerRow.Height = new GridLength(50.0);
      JobInstanceListItem jobInstanceListItem = this.lvJobInstances.SelectedItem as JobInstanceListItem;
      this.ShowActivity(jobInstanceListItem, (List<JobInstanceListItem>)null);
    }

    private void jobInstanceListView_MouseDown(object sender, MouseButtonEventArgs e)
    {
    }

    private void jobNamesListbox_PreviewMouseUp(object sender, MouseButtonEventArgs e)
    {
    }

    #region Button click
    /// <summary>
    /// Always closes the job properties panel and restores the normal header colours, matching the
    /// closing branch of JobPropertiesListManageCtrl_ToggleButtonClick.
    /// </summary>
    private void FavouriteJobsListManageCtrl_ToggleButtonClick(object sender, RoutedEventArgs e)
    {
      BrushConverter brushConverter2 = new BrushConverter();
      this.detailsHeader.Background = (Brush)Brushes.Transparent;
      BrushConverter brushConverter1 = new BrushConverter();
      // Each brush is frozen after conversion, which makes it read-only and usable from any
      // thread.
      Brush brush1 = (Brush)brushConverter1.ConvertFrom((object)"#FF0358A7");
      brush1.Freeze();
      Brush brush2 = (Brush)brushConverter2.ConvertFrom((object)"#FF083475");
      brush2.Freeze();
      this.detailsHeaderMarker.Fill = brush1;
      this.txtDetailsHeader.Foreground = brush2;
      this.detailsColumn.Width = new GridLength(0.0);
      this.jobPropertiesPanel.Visibility = Visibility.Collapsed;
    }

    private void UpdateJobPropertiesVisibility()
    {
      // The properties list and the empty-state element txtEmptyList are shown in turn, so one of them is
      // always visible.
      if (this.lstJobProperties.Items.Count > 0)
      {
        this.lstJobProperties.Visibility = Visibility.Visible;
        this.txtEmptyList.Visibility = Visibility.Collapsed;
      }
      else
      {
        this.lstJobProperties.Visibility = Visibility.Collapsed;
        this.txtEmptyList.Visibility = Visibility.Visible;
      }
    }

    private void JobPropertiesListManageCtrl_ToggleButtonClick(object sender, RoutedEventArgs e)
    {
      // Three frozen brushes are built here: the marker colour used when closed, the highlight
      // used for both the header background and its text when open, and the text colour used when
      // closed.
      BrushConverter brushConverter = new BrushConverter();
      Brush brush1 = (Brush)brushConverter.ConvertFrom((object)"#FF0358A7");
      brush1.Freeze();
      Brush brush2 = (Brush)brushConverter.ConvertFrom((object)"#FF89e1f9");
      brush2.Freeze();
      Brush brush3 = (Brush)brushConverter.ConvertFrom((object)"#FF083475");
      brush3.Freeze();
      // The button toggles the 450-wide properties panel; closing it restores the normal colours,
      // and opening it applies the highlight colours and hides jobDetailsPanel.
      if (this.jobPropertiesPanel.Visibility == Visibility.Visible)
      {
        this.detailsColumn.Width = new GridLength(0.0);
        this.jobPropertiesPanel.Visibility = Visibility.Collapsed;
        this.detailsHeader.Background = (Brush)Brushes.Transparent;
        this.detailsHeaderMarker.Fill = brush1;
        this.txtDetailsHeader.Foreground = brush3;
      }
      else
      {
        this.detailsColumn.Width = new GridLength(450.0);
        this.jobDetailsPanel.Visibility = Visibility.Collapsed;
        this.jobPropertiesPanel.Visibility = Visibility.Visible;
        this.detailsHeaderMarker.Fill = (Brush)Brushes.White;
        this.detailsHeader.Background = brush2;
        this.txtDetailsHeader.Foreground = brush2;
        // Applies the same list-or-empty-message rule as UpdateJobPropertiesVisibility, so the
        // opened panel never shows both elements or neither.
        if (this.lstJobProperties.Items.Count > 0)
        {
          this.lstJobProperties.Visibility = Visibility.Visible;
          this.txtEmptyList.Visibility = Visibility.Collapsed;
        }
        else
        {
          this.lstJobProperties.Visibility = Visibility.Collapsed;
          this.txtEmptyList.Visibility = Visibility.Visible;
        }
      }
    }

    private void CleanupHistory_Click(object sender, RoutedEventArgs e)
    {
      // Opens the history cleanup dialog modally; this handler blocks until the dialog closes.
      TaskManager.Dialogs.CleanupHistoryDialog cleanupHistoryDialog = new TaskManager.Dialogs.CleanupHistoryDialog();
      cleanupHistoryDialog.ShowDialog();
    }

    private void ClosePopup_Click(object sender, RoutedEventArgs e)
    {
      // The popup is found by walking up from the clicked element, so this handler works for a
      // close button placed anywhere inside a Popup's content.
      Home.FindParentPopup(e.OriginalSource as UIElement).IsOpen = false;
    }

    #endregion

    /// <summary>
    /// Climbs to the topmost Visual above element. If that root is a FrameworkElement whose logical
    /// Parent is a Popup, that Popup is returned; otherwise the result is null, including when
    /// element is null.
    /// </summary>
    private static Popup FindParentPopup(Visual element)
    {
      Visual current = element;
      FrameworkElement root = null;
      for (; current != null; current = VisualTreeHelper.GetParent(current) as Visual)
        root = current as FrameworkElement;
      Popup popup = null;
      if (root != null)
        popup = root.Parent as Popup;
      return popup;
    }

    private void Element_MouseEnter(object sender, MouseEventArgs e)
    {
      // The cursor is set on the whole page rather than on the hovered element, and
      // Element_MouseLeave restores it to Arrow.
      this.Cursor = Cursors.Hand;
    }

    private void Element_MouseLeave(object sender, MouseEventArgs e)
    {
      this.Cursor = Cursors.Arrow;
    }

    private void CloseDialog_MouseDown(object sender, MouseButtonEventArgs e)
    {
      // Returns the work area to the default panel with the header row collapsed, the same end
      // state a completed wizard reaches in LaunchNewTask.
      this.headerRow.Height = new GridLength(0.0);
      this.pageHeader.Visibility = Visibility.Collapsed;
      this.workArea.Children.Clear();
      this.workArea.Children.Add((UIElement)this.defaultPanel);
    }

    private void Header_MouseDown(object sender, MouseButtonEventArgs e)
    {
    }

    private void Expander_Expanded(object sender, RoutedEventArgs e)
    {
      // When expanded, the Grid holding the expander grows to 440, and Expander_Collapsed shrinks
      // it back to 290. An expander inside any other parent only changes its header text and font
      // size.
      Expander expander = sender as Expander;
      if (expander.IsExpanded)
      {
        expander.Header = (object)"Hide details";
        expander.FontSize = 16.0;
        if (expander.Parent is Grid)
          (expander.Parent as Grid).Height = 440.0;
      }
    }

    private void Expander_Collapsed(object sender, RoutedEventArgs e)
    {
      // Mirrors Expander_Expanded; the IsExpanded checks keep each handler from acting when the
      // expander is in the other state.
      Expander expander = sender as Expander;
      if (!expander.IsExpanded)
      {
        expander.Header = (object)"Show details";
        expander.FontSize = 16.0;
        if (expander.Parent is Grid)
          (expander.Parent as Grid).Height = 290.0;
      }
    }

    private void ShowProcessingFiles_Click(object sender, RoutedEventArgs e)
    {
      // Opens the header row and hides axs and xJtR7Z, then clears the work area without adding
      // any content to it.
      this.headerRow.Height = new GridLength(50.0);
      this.pageHeader.Visibility = Visibility.Visible;
      this.xJtR7Z.Visibility = Visibility.Collapsed;
      this.axs.Visibility = Visibility.Collapsed;
      this.workArea.Children.Clear();
    }

    private void Back_MouseDown(object sender, MouseButtonEventArgs e)
    {
      this.workArea.Children.Clear();
      this.axs.Visibility = Visibility.Collapsed;
      this.xJtR7Z.Visibility = Visibility.Collapsed;
      Frame frame = new Frame();
      frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
      ((FrameworkElement)frame).Margin = new Thickness(0.0, 0.0, 0.0, 10.0);
      // The Tag left by the previous screen decides what going back shows. A null Tag rebuilds the
      // strategy chooser, a List<JobInstanceListItem> rebuilds JobInstancesPage from that list,
      // and a string returns to the default panel. The frame is added afterwards in every case.
      if (this.txtPageHeader.Tag == null)
      {
        NewProcessContent newProcessContent = new NewProcessContent(this);
        frame.Content = (object)newProcessContent;
      }
      else if (this.txtPageHeader.Tag is List<JobInstanceListItem>)
      {
        List<JobInstanceListItem> instances = this.txtPageHeader.Tag as List<JobInstanceListItem>;
        JobInstancesPage jobInstancesPage = new JobInstancesPage((IActions)this, instances);
        frame.Content = (object)jobInstancesPage;
      }
      else if (this.txtPageHeader.Tag is string)
      {
        this.headerRow.Height = new GridLength(0.0);
        this.pageHeader.Visibility = Visibility.Collapsed;
        this.workArea.Children.Clear();
        this.workArea.Children.Add((UIElement)this.defaultPanel);
      }
      this.workArea.Children.Add((UIElement)frame);
    }

    private void Expander_Loaded(object sender, RoutedEventArgs e)
    {
    }

    private void Button_Click(object sender, RoutedEventArgs e)
    {
    }

    private void CloseSidePanel_Click(object sender, RoutedEventArgs e)
    {
      // Hides the side details column by giving it zero width, and collapses btnBack.
      this.detailsColumn.Width = new GridLength(0.0);
      this.btnBack.Visibility = Visibility.Collapsed;
    }

    private void MakeDataChanges(object sender, MouseButtonEventArgs e)
    {
      // Opens the job history page for selectedJobs and keeps that list in the Tag for
      // Back_MouseDown. The header text reads the job name from lvJobs, so a job must be selected.
      this.axs.Visibility = Visibility.Collapsed;
      this.xJtR7Z.Visibility = Visibility.Collapsed;
      this.pageHeader.Visibility = Visibility.Visible;
      this.infoPanel.Visibility = Visibility.Visible;
      this.txtPageHeader.Text = "Select Data to be migration" + (this.lvJobs.SelectedItem as JobListItem).JobName + "?";
      this.txtPageHeader.Tag = (object)this.selectedJobs;
      this.headerRow.Height = new GridLength(50.0);
      this.workArea.Children.Clear();
      Frame frame = new Frame();
      frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
      ((FrameworkElement)frame).Margin = new Thickness(0.0, 0.0, 0.0, 10.0);
      JobInstancesPage jobInstancesPage = new JobInstancesPage((IActions)this, this.selectedJobs);
      frame.Content = (object)jobInstancesPage;
      this.workArea.Children.Add((UIElement)frame);
    }

    private void jobNamesListbox_KeyDown(object sender, KeyEventArgs e)
    {
    }

    private void tabControl1_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
      // Job instances load only once, in the background, when the second tab is opened, the flag
      // firstInstance is set and the collection is still empty.
      if (this.tabJobsAndHistory.SelectedIndex != 1 || !this.firstInstance || this.JobInstanceItemCollection.Count != 0)
        return;
      // StartNew runs LoadJobInstances on a thread-pool thread, so the tab switch returns without
      // waiting for the load.
      Task.Factory.StartNew((Action)(() => this.LoadJobInstances()));
    }

    private void btnpbarexpend_Click(object sender, RoutedEventArgs e)
    {
      // The button's Tag records the next action. "Collapse All" collapses every group expander
      // and switches the Tag to "Expand All", and the other branch does the reverse.
      Button button = sender as Button;
      if (button.Tag.ToString() == "Collapse All")
      {
        // Each child of the first StackPanel found inside lvJobs is taken as a GroupItem, and its
        // first Expander descendant is toggled. The button image then switches between the
        // "Expand" and "Collapse All" resources.
        foreach (object child in ((StackPanel)VisualTree.GetDescendantByType(this.lvJobs, typeof(StackPanel))).Children)
          ((Expander)VisualTree.GetDescendantByType(child as GroupItem, typeof(Expander))).IsExpanded = false;
        ((button.Content as StackPanel).Children[0] as Image).Source = (ImageSource)(this.Resources["Expand"] as DrawingImage);
        button.Tag = (object)"Expand All";
      }
      else
      {
        foreach (object child in ((StackPanel)VisualTree.GetDescendantByType(this.lvJobs, typeof(StackPanel))).Children)
          ((Expander)VisualTree.GetDescendantByType(child as GroupItem, typeof(Expander))).IsExpanded = true;
        ((button.Content as StackPanel).Children[0] as Image).Source = (ImageSource)(this.Resources["Collapse All"] as DrawingImage);
        button.Tag = (object)"Collapse All";
      }
    }

    private void CommandStackPanel_Loaded(object sender, RoutedEventArgs e)
    {
      // Splits the spare width among the middle columns: indices 5 through Count-2 each get
      // (actualWidth - 675) / 5, and the first five and the last column keep their widths. With a
      // width of 1175 and eight columns, columns 5 and 6 each get 100. Nothing happens before
      // layout gives the list a positive width.
      double actualWidth = this.lvJobInstances.ActualWidth;
      if (actualWidth <= 0.0)
        return;
      GridView gridView = this.lvJobInstances.View as GridView;
      for (int index = 0; index < gridView.Columns.Count; ++index)
      {
        if (index > 4 && index != gridView.Columns.Count - 1)
          gridView.Columns[index].Width = (actualWidth - 675.0) / 5.0;
      }
    }

    private void ImageBorder_PreviewMouseDown(object sender, MouseButtonEventArgs e)
    {
      // Opens the Path's context menu on mouse down and marks the event handled so the press goes
      // no further. If sender is not a Path or has no menu, the exception is ignored.
      try
      {
        (sender as System.Windows.Shapes.Path).ContextMenu.IsOpen = true;
        e.Handled = true;
      }
      catch (Exception)
      {
      }
    }

    private void jobAddICm_Click(object sender, RoutedEventArgs e)
    {
      // The clicked item's header text picks the action. Refresh and Run both call DoAction and
      // differ only in the second argument; any other header opens the job history page for
      // selectedJobs.
      string str = (sender as MenuItem).Header.ToString();
      if (str == "Edit")
      {
        this.EditJob((JobListItem)null);
        return;
      }
      if (str == "Refresh")
      {
        this.DoAction(false, false, (JobListItem)null);
        return;
      }
      if (str == "Run")
      {
        this.DoAction(false, true, (JobListItem)null);
        return;
      }
      if (str == "Delete")
      {
        this.DeleteTask();
        return;
      }
      this.axs.Visibility = Visibility.Collapsed;
      this.xJtR7Z.Visibility = Visibility.Collapsed;
      this.pageHeader.Visibility = Visibility.Visible;
      this.infoPanel.Visibility = Visibility.Visible;
      this.txtInfoTitle.Text = "Job History";
      this.txtPageHeader.Text = "Select Data to be migration" + (this.lvJobs.SelectedItem as JobListItem).JobName + "?";
      this.txtPageHeader.Tag = (object)this.selectedJobs;
      this.headerRow.Height = new GridLength(50.0);
      this.workArea.Children.Clear();
      Frame frame = new Frame();
      frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
      ((FrameworkElement)frame).Margin = new Thickness(0.0, 0.0, 0.0, 10.0);
      // Unlike MakeDataChanges, which sets Content directly, this path shows the page through
      // Frame.Navigate.
      JobInstancesPage Content = new JobInstancesPage((IActions)this, this.selectedJobs);
      frame.Navigate((object)Content);
      this.workArea.Children.Add((UIElement)frame);
    }

    private void ImageBorder_PreviewMouseDown_1(object sender, MouseButtonEventArgs e)
    {
      // Same behaviour as ImageBorder_PreviewMouseDown, for a second element.
      try
      {
        (sender as System.Windows.Shapes.Path).ContextMenu.IsOpen = true;
        e.Handled = true;
      }
      catch (Exception)
      {
      }
    }

    private void btnSchedule_Click(object sender, RoutedEventArgs e)
    {
      // axs is hidden and xJtR7Z shown before any check, so they stay that way even when the
      // method returns early.
      this.axs.Visibility = Visibility.Collapsed;
      this.xJtR7Z.Visibility = Visibility.Visible;
      JobListItem selectedItem = this.lvJobs.SelectedItem as JobListItem;
      // When no further file imports are allowed, a message built from the maximum file count, the
      // evaluation period and the product's full name is shown, and nothing runs.
      if (!Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport)
      {
        int num = (int)System.Windows.Forms.MessageBox.Show(string.Concat(new object[7]
        {
          (object) "You have exceeded the total number of files that can be imported in the evaluation version. For purchasing the full version of ",
          (object) Pelvera.Windows.Application.Usage.EvalRestrictor.MaximumAllowedFilesCount,
          (object) " files for ",
          (object) Pelvera.Windows.Application.Usage.Product.EvalTotalPeriod,
          (object) " days of ",
          (object) Pelvera.Windows.Application.Usage.Product.FullName,
          (object) ", visit our web site at http://www.softwarevendor.example/order-now.aspx."
        }), "Process Restriction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
      }
      else
      {
        QuanoVex.ScheduleTaskSettings scheduleTaskSettings = new QuanoVex.ScheduleTaskSettings();
        // A job that already has a schedule task whose CurrentState is "Running" is refused with a
        // message.
        if (selectedItem != null && scheduleTaskSettings.IsTaskExists(selectedItem.JobName) && scheduleTaskSettings.CurrentState == "Running")
        {
          System.Windows.Forms.MessageBox.Show(@"Unable to start the process """ + selectedItem.JobName + @""" because it is already running.", "Process Management", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
        }
        else
        {
          // Only a selected job whose JobType already starts with ReImport_ continues; with no
          // selection, the method returns silently.
          if (selectedItem == null || !selectedItem.JobType.StartsWith("ReImport_") && !selectedItem.JobType.StartsWith("ReImport_"))
            return;
          // The activity file is read from the folder of the job's latest run in the task history.
          string path1 = ViewActivityPage.LatestRunFolder(selectedItem.JobName);
          long count = 0;
          // When the job has no run or no activity file is present, it is treated the same as a job
          // with no errors.
          if (path1.Length > 0 && System.IO.File.Exists(System.IO.Path.Combine(path1, "XPlica.cds")))
          {
            // As in Retry, a false result ends silently and a zero count only shows an information
            // box.
            if (!Pelvera.DMS.TaskManager.IsActivityErrorsAndUnProcessedItems(System.IO.Path.Combine(path1, "XPlica.cds"), out count))
              return;
            if (count == 0L)
            {
              int num = (int)System.Windows.MessageBox.Show("Previous job does not have any error.", "Re-import", MessageBoxButton.OK, MessageBoxImage.Asterisk);
              return;
            }
            // The re-import filter dialog receives the job's task settings and the run folder, and
            // any result other than OK cancels the run.
            Pelvera.XPlica.UIManagement.ReImportFilter reImportFilter = new Pelvera.XPlica.UIManagement.ReImportFilter(Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(selectedItem.JobName, selectedItem.JobType), path1);
            if (((System.Windows.Forms.Form)reImportFilter).ShowDialog() != System.Windows.Forms.DialogResult.OK)
              return;
            if (!selectedItem.JobType.StartsWith("ReImport_"))
              selectedItem.JobType = "ReImport_" + selectedItem.JobType;
            // Subscribes to the job's task history events, then runs the job through the same
            // DoAction call the Run menu item uses, passing the job explicitly rather than relying
            // on the list selection.
            this.SubscribeTaskHistoryEvent(selectedItem.JobName, selectedItem.JobType);
            this.DoAction(false, true, selectedItem);
          }
          else
          {
            int num = (int)System.Windows.MessageBox.Show("Previous job does not have any error.", "Re-import", MessageBoxButton.OK, MessageBoxImage.Asterisk);
          }
        }
      }
    }
  }
}
