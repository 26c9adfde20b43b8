/*
 * Code-behind for a WPF dashboard that lists migration jobs in a ListView named lvProcessItems and
 * can switch it between a tile layout and a grid layout. It regroups, re-sorts and filters the
 * list's collection view by a search box and the predefinedFilters selector. It routes menu,
 * button and mouse actions to a DashBoardViewModel taken from DataContext, which is usually read
 * fresh at each call. Reload cancels job loading, swaps in a new view model that the main page's
 * view model shares, and enumerates jobs again. Other handlers open modal validation and
 * export-task windows, owned by the host window, for the selected job.
 */
using System;
using System.IO;
using System.Linq;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Data;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core;
using MainApp;
using Pelvera.DocKIT.Core.SharePoint;
using System.Windows.Interop;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Azure;
using System.ComponentModel;
using System.Threading;
using DMSHome.Pages;

namespace Pelvera.DocKIT.UX.View
{
    public partial class DashBoard : UserControl
    {
        /// <summary>
        /// Set by ResetDataContext and MigrateProjects to the same instance they put in
        /// DataContext. Several handlers declare a local of the same name read from DataContext,
        /// and those handlers leave this field unchanged.
        /// </summary>
        public DashBoardViewModel _dashBoardViewModel;
        /// <summary>
        /// Holds the ItemsPanel that was active on the first DisplayGridView call, so later
        /// switches to the grid layout can put that panel back after the tile layout has replaced
        /// it.
        /// </summary>
        ItemsPanelTemplate defaultPanelTemplate;
        public DashBoard()
        {
            InitializeComponent();
        }

        void GridViewColumnHeader_MouseRightButtonUp(object sender, MouseButtonEventArgs e)
        {
        }

        void GridViewColumnHeader_DoubleClick(object sender, MouseButtonEventArgs e)
        {
        }

        /// <summary>
        /// Switches to the tile layout from code; unlike ToTileView it also clears the list's Style
        /// and leaves btnSwitchView alone. Any exception while reading or applying the resources is
        /// logged with an empty Guid and not rethrown.
        /// </summary>
        public void DisplayTileView()
        {
            try
            {
                lvProcessItems.Style = null;
                lvProcessItems.View = Resources[DashBoarConstants.TILEITEMVIEW] as ViewBase;
                lvProcessItems.ItemContainerStyle = Resources[DashBoarConstants.TILEITEM] as Style;
                lvProcessItems.ItemsPanel = Resources[DashBoarConstants.DEFAULT_ITEMSPANEL] as ItemsPanelTemplate;
                // Clears the group styles before adding one, so the list carries only the tile
                // group style rather than collecting one more style on each switch.
                lvProcessItems.GroupStyle.Clear();
                lvProcessItems.GroupStyle.Add(Resources[DashBoarConstants.TILE_GROUPSTYLE] as GroupStyle);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_DISPLAYTILEVIEW, ex.Message);
            }
        }

        /// <summary>
        /// Event-handler form of the tile switch, which also hides btnSwitchView so it only shows
        /// in grid mode.
        /// </summary>
        private void ToTileView(object sender, RoutedEventArgs e)
        {
            lvProcessItems.View = Resources[DashBoarConstants.TILEITEMVIEW] as ViewBase;
            lvProcessItems.ItemContainerStyle = Resources[DashBoarConstants.TILEITEM] as Style;
            lvProcessItems.ItemsPanel = Resources[DashBoarConstants.DEFAULT_ITEMSPANEL] as ItemsPanelTemplate;
            lvProcessItems.GroupStyle.Clear();
            lvProcessItems.GroupStyle.Add(Resources[DashBoarConstants.TILE_GROUPSTYLE] as GroupStyle);
            btnSwitchView.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Event-handler form of the grid switch. It restores defaultPanelTemplate as it stands and
        /// does not capture it.
        /// </summary>
        private void ToGridView(object sender, RoutedEventArgs e)
        {
            btnSwitchView.Visibility = Visibility.Visible;
            lvProcessItems.View = Resources[DashBoarConstants.GRIDITEMVIEW] as ViewBase;
            lvProcessItems.ItemContainerStyle = Resources[DashBoarConstants.GRIDITEM] as Style;
            lvProcessItems.ItemsPanel = defaultPanelTemplate;
            lvProcessItems.GroupStyle.Clear();
            lvProcessItems.GroupStyle.Add(Resources[DashBoarConstants.GRID_GROUPSTYLE] as GroupStyle);

            // Column widths are only set once the list has been laid out, because ActualWidth is 0
            // before that.
            double actualWidth = lvProcessItems.ActualWidth;
            if (actualWidth > 0)
            {
                GridView gridView = lvProcessItems.View as GridView;
                for (int i = 0; i < gridView.Columns.Count; i++)
                {
                    // The first and last columns keep their own widths and every column between
                    // them gets an equal share of the width left after 125 units. Example:
                    // ActualWidth 725 gives (725 - 125) / 6 = 100 per middle column here.
                    if (i != 0 && i != gridView.Columns.Count - 1)
                    {
                        gridView.Columns[i].Width = (actualWidth - 125) / 6;
                    }
                }
            }
        }

        /// <summary>
        /// On load, shows the jobs loading progress bar and the New button; any exception is
        /// dropped silently.
        /// </summary>
        private void lvProcessItems_Grid_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                pbJobsLoading.Visibility = Visibility.Visible;
                btnNew.Visibility = Visibility.Visible;
            }
            catch
            { }
        }

        /// <summary>
        /// Regroups the list whenever the group-by selector changes. Index 0 groups and sorts by
        /// ProjectName, 1 groups by DateAsCategory with no sort, 2 groups and sorts by ProjectType,
        /// and 3 groups and sorts by IsChecked. Any other index leaves the current grouping as it
        /// is, and nothing happens before ItemsSource is set.
        /// </summary>
        private void groupByCmbChange(object sender, SelectionChangedEventArgs e)
        {
            if (lvProcessItems != null && lvProcessItems.ItemsSource != null)
            {
                if (predefinedFilters.SelectedIndex == 0)
                {
                    CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                    myView.GroupDescriptions.Clear();

                    // The converter decides which group an item falls into, while the sort below
                    // still orders items by the raw ProjectName value.
                    PropertyGroupDescription groupDescript = new PropertyGroupDescription("ProjectName", new RelativeNameConverter());
                    myView.GroupDescriptions.Add(groupDescript);

                    myView.SortDescriptions.Clear();
                    SortDescription sd = new SortDescription("ProjectName", ListSortDirection.Ascending);
                    myView.SortDescriptions.Add(sd);
                }
                else if (predefinedFilters.SelectedIndex == 1)
                {
                    CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                    myView.GroupDescriptions.Clear();
                    PropertyGroupDescription groupDescript = new PropertyGroupDescription("DateAsCategory", new RelativeDateValueConverter());
                    myView.GroupDescriptions.Add(groupDescript);

                    // Date grouping clears the sort, so the groups follow the source order of the
                    // items.
                    myView.SortDescriptions.Clear();
                }
                else if (predefinedFilters.SelectedIndex == 2)
                {
                    CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                    myView.GroupDescriptions.Clear();
                    PropertyGroupDescription groupDescript = new PropertyGroupDescription("ProjectType", new RelativeCategoryConverter());
                    myView.GroupDescriptions.Add(groupDescript);

                    myView.SortDescriptions.Clear();
                    SortDescription sd = new SortDescription("ProjectType", ListSortDirection.Ascending);
                    myView.SortDescriptions.Add(sd);
                }
                else if (predefinedFilters.SelectedIndex == 3)
                {
                    CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                    myView.GroupDescriptions.Clear();
                    PropertyGroupDescription groupDescript = new PropertyGroupDescription("IsChecked");
                    myView.GroupDescriptions.Add(groupDescript);

                    myView.SortDescriptions.Clear();
                    SortDescription sd = new SortDescription("IsChecked", ListSortDirection.Ascending);
                    myView.SortDescriptions.Add(sd);
                }
            }
        }

        private void txtSearch_TextChanged(object sender, TextChangedEventArgs e)
        {
        }

        /// <summary>
        /// Filtering runs only when Enter is pressed, because the refresh re-runs ItemFilter;
        /// typing alone does not filter the list.
        /// </summary>
        private void txtSearch_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                CollectionViewSourceRefresh();
            }
        }

        /// <summary>
        /// A ToggleButton state of false shows the grid; true and also null (three-state) show
        /// tiles. The New button is visible in both cases, and the refresh afterwards reapplies
        /// sorting, filtering and grouping to the new layout.
        /// </summary>
        private void ToggleTheViewButton_Click(object sender, RoutedEventArgs e)
        {
            bool? val = (sender as ToggleButton).IsChecked;

            if (val == false)
            {
                btnNew.Visibility = Visibility.Visible;
                DisplayGridView();
            }
            else
            {
                btnNew.Visibility = Visibility.Visible;
                DisplayTileView();
            }
            CollectionViewSourceRefresh();
        }

        /// <summary>
        /// Switches to the grid layout and resizes its middle columns to the list's current width,
        /// then scrolls the selected job back into view. Any exception is logged with an empty Guid
        /// and not rethrown.
        /// </summary>
        public void DisplayGridView()
        {
            try
            {
                // Only the first call captures the panel, so whichever ItemsPanel was active then
                // is the one every later grid switch restores.
                if (defaultPanelTemplate == null)
                {
                    defaultPanelTemplate = lvProcessItems.ItemsPanel;
                }
                lvProcessItems.View = Resources[DashBoarConstants.GRIDITEMVIEW] as ViewBase;
                lvProcessItems.ItemContainerStyle = Resources[DashBoarConstants.GRIDITEM] as Style;
                lvProcessItems.ItemsPanel = defaultPanelTemplate;
                lvProcessItems.GroupStyle.Clear();
                lvProcessItems.GroupStyle.Add(Resources[DashBoarConstants.GRID_GROUPSTYLE] as GroupStyle);

                // Same width rule as ToGridView but divided by 5. Example: ActualWidth 725 gives
                // (725 - 125) / 5 = 120 for each column except the first and last.
                double actualWidth = lvProcessItems.ActualWidth;
                if (actualWidth > 0)
                {
                    for (int i = 0; i < (lvProcessItems.View as GridView).Columns.Count; i++)
                    {
                        if (i != 0 && i != (lvProcessItems.View as GridView).Columns.Count - 1)
                        {
                            (lvProcessItems.View as GridView).Columns[i].Width = (actualWidth - 125) / 5;
                        }
                    }
                }

                // Changing the view rebuilds the item containers, so the selected job is scrolled
                // back into view.
                if (lvProcessItems.SelectedItem != null)
                    lvProcessItems.ScrollIntoView(lvProcessItems.SelectedItem);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_DISPLAYGRIDVIEW, ex.Message);
            }
        }
        
        /// <summary>
        /// Keeps the column widths in step with the list when it is resized.
        /// </summary>
        private void lvProcessItems_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            PreviewArea_SPSiteCollection();
        }

        /// <summary>
        /// Applies the (width - 125) / 5 sizing to every column except the first and last. It
        /// returns early when the list or its View is null, skips the work while ActualWidth is 0,
        /// and logs any exception instead of throwing.
        /// </summary>
        private void PreviewArea_SPSiteCollection()
        {
            try
            {
                if (lvProcessItems == null)
                    return;
                double actualWidth = lvProcessItems.ActualWidth;
                if (lvProcessItems.View == null)
                    return;
                if (actualWidth > 0)
                {
                    for (int i = 0; i < (lvProcessItems.View as GridView).Columns.Count; i++)
                    {
                        if (i != 0 && i != (lvProcessItems.View as GridView).Columns.Count - 1)
                        {
                            (lvProcessItems.View as GridView).Columns[i].Width = (actualWidth - 125) / 5;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_PREVIEWAREA_SPSITECOLLECTION, ex.Message);
            }
        }

        /// <summary>
        /// Runs the view model's job-details command for the selected item, only when that command
        /// reports it can execute for that item.
        /// </summary>
        void ProjectStatus(object sender, MouseButtonEventArgs e)
        {
            object item = lvProcessItems.SelectedItem;
            DashBoardViewModel _dashBoardViewModel = (DashBoardViewModel)this.DataContext;
            if (_dashBoardViewModel.GetJobDetailsCommand.CanExecute(item))
                _dashBoardViewModel.GetJobDetailsCommand.Execute(item);
        }

        /// <summary>
        /// Runs the view model's GetProjectSettings command for the selected item if CanExecute
        /// allows it.
        /// </summary>
        private void GridViewColumnHeader_DoubleClick1(object sender, MouseButtonEventArgs e)
        {
            object item = lvProcessItems.SelectedItem;
            DashBoardViewModel _dashBoardViewModel = (DashBoardViewModel)this.DataContext;
            if (_dashBoardViewModel.GetProjectSettings.CanExecute(item))
                _dashBoardViewModel.GetProjectSettings.Execute(item);
        }

        /// <summary>
        /// Groups the given list's default view by the history group property and replaces any
        /// grouping it had before. GetDefaultView returns null for a null ItemsSource, in which
        /// case nothing is grouped.
        /// </summary>
        public void GroupHistoryItems(ListView lst)
        {
            CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(lst.ItemsSource);
            PropertyGroupDescription groupDescription = new PropertyGroupDescription(DashBoarConstants.HISTORY_GROUPPROPERTY);
            if (view != null)
            {
                view.GroupDescriptions.Clear();
                view.GroupDescriptions.Add(groupDescription);
            }
        }

        /// <summary>
        /// Re-sorts and refreshes the job CollectionViewSource, which re-runs ItemFilter on every
        /// item, then reapplies the grouping chosen in predefinedFilters using the same four cases
        /// as groupByCmbChange. Any failure is logged under the core category with a new Guid.
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                // FindResource throws when the key is missing, so that case lands in the catch
                // below; the null check only covers a resource of another type.
                CollectionViewSource view = FindResource(DashBoarConstants.JOBCOLLVIEWSOURCE) as CollectionViewSource;
                if (view == null)
                    return;
                ICollectionView collView = view.View;
                view.SortDescriptions.Clear();
                view.SortDescriptions.Add(new SortDescription("ProjectName", ListSortDirection.Descending));
                view.SortDescriptions.Add(new SortDescription("ProjectName", ListSortDirection.Descending));

                // The view stays null until the source has data, so the refresh is skipped then.
                if (collView != null)
                    collView.Refresh();

                // The grouping is applied to the default view of ItemsSource, separately from the
                // sort descriptions set on the CollectionViewSource above.
                if (lvProcessItems != null && lvProcessItems.ItemsSource != null)
                {
                    if (predefinedFilters.SelectedIndex == 0)
                    {
                        CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                        myView.GroupDescriptions.Clear();
                        PropertyGroupDescription groupDescript = new PropertyGroupDescription("ProjectName", new RelativeNameConverter());
                        myView.GroupDescriptions.Add(groupDescript);

                        myView.SortDescriptions.Clear();
                        SortDescription sd = new SortDescription("ProjectName", ListSortDirection.Ascending);
                        myView.SortDescriptions.Add(sd);
                    }
                    else if (predefinedFilters.SelectedIndex == 1)
                    {
                        CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                        myView.GroupDescriptions.Clear();
                        PropertyGroupDescription groupDescript = new PropertyGroupDescription("DateAsCategory", new RelativeDateValueConverter());
                        myView.GroupDescriptions.Add(groupDescript);

                        myView.SortDescriptions.Clear();
                    }
                    else if (predefinedFilters.SelectedIndex == 2)
                    {
                        CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                        myView.GroupDescriptions.Clear();
                        PropertyGroupDescription groupDescript = new PropertyGroupDescription("ProjectType", new RelativeCategoryConverter());
                        myView.GroupDescriptions.Add(groupDescript);

                        myView.SortDescriptions.Clear();
                        SortDescription sd = new SortDescription("ProjectType", ListSortDirection.Ascending);
                        myView.SortDescriptions.Add(sd);
                    }
                    else if (predefinedFilters.SelectedIndex == 3)
                    {
                        CollectionView myView = (CollectionView)CollectionViewSource.GetDefaultView(lvProcessItems.ItemsSource);
                        myView.GroupDescriptions.Clear();
                        PropertyGroupDescription groupDescript = new PropertyGroupDescription("IsChecked");
                        myView.GroupDescriptions.Add(groupDescript);

                        myView.SortDescriptions.Clear();
                        SortDescription sd = new SortDescription("IsChecked", ListSortDirection.Ascending);
                        myView.SortDescriptions.Add(sd);
                    }
                   
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.CATEGORY_CORE, DashBoarConstants.PROCESSID_COLLECTIONVIEWSOURCEREFRESH, ex.Message);
            }
        }

        private void RefreshButton_Click(object sender, RoutedEventArgs e)
        {
            Reload();
        }

        /// <summary>
        /// Full reload whose order matters. The search text is cleared first so the filter accepts
        /// every job. Pending job loading is cancelled before the view model is replaced, so the
        /// old loading work gets the cancel request. Refresh then enumerates jobs on whatever view
        /// model is in DataContext at that point. Grouping is reapplied, and Topology is refreshed
        /// last.
        /// </summary>
        public void Reload()
        {
            try
            {
                txtSearch.Text = string.Empty;
                CancelJobLoading();
                ResetDataContext();
                Refresh();
                CollectionViewSourceRefresh();
                Topology.Refresh();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_RELOAD, ex.Message);
            }
        }

        /// <summary>
        /// Cancels the current job-loading token and puts a fresh CancellationTokenSource in its
        /// place, so the next EnumerateJobs has a token that is not already cancelled. It does
        /// nothing when DataContext is not a DashBoardViewModel.
        /// </summary>
        private void CancelJobLoading()
        {
            try
            {
                DashBoardViewModel dashBoardViewModel = this.DataContext as DashBoardViewModel;
                if (dashBoardViewModel != null)
                {
                    dashBoardViewModel.CancelTokenForJobs.Cancel();
                    dashBoardViewModel.CancelTokenForJobs = new CancellationTokenSource();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_CANCELJOBLOADING, ex.Message);
            }
        }

        /// <summary>
        /// Replaces the dashboard view model with a new instance, but only when the host window's
        /// frame shows a MainPage that has a main view model. Otherwise the old DataContext stays.
        /// The host window is cast to DockitMigrator.MainWindow; a failed cast gives null, and the
        /// exception from reading hyperLinkFrame is logged.
        /// </summary>
        private void ResetDataContext()
        {
            try
            {
                DashBoardViewModel dashBoardViewModel1 = new DashBoardViewModel();
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).hyperLinkFrame.Content as MainPage;

                if (mainPage != null && mainPage._mainViewModel != null)
                {
                    // All three references are cleared before any is set, and then all three get
                    // the same new instance, so this control, its field and the main view model
                    // end up sharing one view model.
                    this.DataContext = null;
                    _dashBoardViewModel = null;
                    mainPage._mainViewModel.DashBoardVModel = null;
                    _dashBoardViewModel = dashBoardViewModel1;
                    this.DataContext = dashBoardViewModel1;
                    mainPage._mainViewModel.DashBoardVModel = dashBoardViewModel1;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_RESETDATACONTEXT, ex.Message);
            }
        }

        /// <summary>
        /// Asks the current view model to enumerate jobs; when DataContext is not a
        /// DashBoardViewModel nothing happens. Errors are written with WriteLine rather than
        /// WriteError.
        /// </summary>
        public void Refresh()
        {
            try
            {
                DashBoardViewModel dashBoardViewModel = this.DataContext as DashBoardViewModel;
                if (dashBoardViewModel != null)
                {
                    dashBoardViewModel.EnumerateJobs();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_REFRESH, ex.Message);
            }
        }

        /// <summary>
        /// Keeps the selected job visible and enables the project actions (button and four menu
        /// items) only while a job is selected. This is a stricter rule than InvalidateActions,
        /// which only checks that the list has items.
        /// </summary>
        private void lvProcessItems_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (lvProcessItems != null && lvProcessItems.SelectedItem != null)
                    lvProcessItems.ScrollIntoView(lvProcessItems.SelectedItem);

                if (lvProcessItems != null)
                {
                    bool hasSelection = lvProcessItems.SelectedItem != null;
                    btnGetProjectSettings.IsEnabled = hasSelection;
                    mi_GetProjectDetails.IsEnabled = hasSelection;
                    mi_GetProjectSettings.IsEnabled = hasSelection;
                    mi_MigrateProject.IsEnabled = hasSelection;
                    mi_ResetStatus.IsEnabled = hasSelection;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_SELECTIONCHANGED, ex.Message);
            }
        }
       
        // Custom filter for the item.
        private void ItemFilter(object sender, FilterEventArgs e)
        {
            try
            {
            if (String.IsNullOrEmpty(txtSearch.Text))
            {
                e.Accepted = (e.Item as DashBoardModel).ProjectName.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) >= 0 || (e.Item as DashBoardModel).Description.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) >= 0;
            }
            else
                e.Accepted = ((e.Item as DashBoardModel).ProjectName.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) >= 0 ||
					(e.Item as DashBoardModel).Description.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) >= 0) && !(e.Item as DashBoardModel).IsNewProject;
		}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_ITEMFILTER, ex.Message);
			}
		}

        /// <summary>
        /// The handlers above and below each pass one MigrationType to GetSelectedMigrationType.
        /// </summary>
        private void AllProjects(object sender, RoutedEventArgs e)
        {
            GetSelectedMigrationType(MigrationType.Office365);
        }

        private void AllProjects2(object sender, RoutedEventArgs e)
        {
            GetSelectedMigrationType(MigrationType.OneDrive);
        }

        private void ClearCustomVPFilter(object sender, RoutedEventArgs e)
        {
            GetSelectedMigrationType(MigrationType.NULL);
        }

        private void btnSpOnPremises_Click(object sender, RoutedEventArgs e)
        {
            GetSelectedMigrationType(MigrationType.SPOnPremises);
        }

        /// <summary>
        /// Stores the chosen migration type on the view model and collapses the type chooser. It
        /// then opens the new-job view for any type except MigrationType.NULL, which only clears
        /// the choice. Nothing happens when DataContext is not a DashBoardViewModel.
        /// </summary>
        private void GetSelectedMigrationType(MigrationType migrationType)
        {
            try
            {
                DashBoardViewModel _dashBoardViewModel = this.DataContext as DashBoardViewModel;
                if (_dashBoardViewModel != null)
                {
                    _dashBoardViewModel.GrdMigrationType = migrationType;
                    _dashBoardViewModel.GrdMigrationTypeVisibility = Visibility.Collapsed;

                    if (migrationType != MigrationType.NULL)
                        _dashBoardViewModel.GetViewToNewJob();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.PROCESSID_MIGRATIONLAUNCH, DashBoarConstants.PROCESSID_MIGRATIONLAUNCH, ex.Message);
            }
        }

        /// <summary>
        /// Builds a placeholder DashBoardModel flagged as a new project in state "New" and hands it
        /// to GetProjectDetails, so the details view opens for a project that is not yet in the
        /// list.
        /// </summary>
        private void GridViewColumnHeader_DoubleClick2(object sender, RoutedEventArgs e)
        {
            try
            {
                DashBoardViewModel _dashBoardViewModel = this.DataContext as DashBoardViewModel;
                if (_dashBoardViewModel != null)
                {
                    DashBoardModel setProjectName = new DashBoardModel();
                    setProjectName.ProjectName = DashBoarConstants.NEWPROJECT;
                    setProjectName.IsNewProject = true;
                    setProjectName.CurrentState = "New";
                    _dashBoardViewModel.GetProjectDetails(setProjectName);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.PROCESSID_MIGRATIONLAUNCH, DashBoarConstants.PROCESSID_MIGRATIONLAUNCH, ex.Message);
            }
        }

        private void RefreshList(object sender, RoutedEventArgs e)
        {
            CollectionViewSourceRefresh();
        }

        /// <summary>
        /// The pointer shows a hand while over the folder path and goes back to the arrow when it
        /// leaves.
        /// </summary>
        private void FolderPath_MouseEnter(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Hand;
        }

        private void FolderPath_MouseLeave(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Arrow;
        }

        private void FolderPath_Click(object sender, RoutedEventArgs e)
        {
        }

        private void ResetUserStatus(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Expects a DashBoardModel to be selected. Data-validation jobs are sent to AddTask
        /// instead of this dialog. For other jobs it loads the project's settings by name and
        /// builds a ValidationPage bound to a fresh ValidationViewModel. It hosts that page in a
        /// ValidateDialog owned by the window containing this control. ShowDialog sits outside the
        /// try, so the dialog still opens, possibly empty, when the setup throws.
        /// </summary>
        private async void OpenValidation(object sender, RoutedEventArgs e)
        {
            object item = lvProcessItems.SelectedItem;
            if (((DashBoardModel)(item)).JobType == JobType.DataValidation)
            {
                AddTask();
                return;
            }

            DockitMigrator.View.DMSHome.ValidateDialog pdfViewer = new DockitMigrator.View.DMSHome.ValidateDialog();
            try
            {
                Window window = Window.GetWindow(this);

                // The owner is set through the native window handle so the modal dialog stays in
                // front of the host window.
                var helper = new WindowInteropHelper(pdfViewer);
                helper.Owner = new WindowInteropHelper(window).Handle;

                ValidationPage _partialPage = new ValidationPage(true);

                ProjectSettings projSettings = await ProjectSettings.LoadProjectAsync(((DashBoardModel)(item)).ProjectName);
                // The summary report and the project-name text are hidden on this page, so it
                // shows only the validation view.
                _partialPage.wb_SummaryReport.Visibility = Visibility.Collapsed;
                _partialPage.txtProjectName1.Visibility = Visibility.Collapsed;
                ValidationViewModel validationModelHost = new ValidationViewModel(projSettings);
                validationModelHost.DoesLaunchedFromMenu = true;
                _partialPage.CurrentPage.DataContext = null;

                validationModelHost = new ValidationViewModel(projSettings);

                validationModelHost.DisplayValidationView();
                validationModelHost.DoesLaunchedFromMenu = true;

                _partialPage.CurrentPage.DataContext = validationModelHost;

                // The model is set to Idle before the page is attached, so the dialog opens in its
                // starting state.
                validationModelHost.ItemState = ItemState.Idle;

                _partialPage.DataContext = validationModelHost;
                pdfViewer.gdb.Content = _partialPage;
                _partialPage = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_OPENVALIDATION, ex.Message);
            }

            pdfViewer.ShowDialog();
            pdfViewer = null;
        }

        /// <summary>
        /// Only runs for data-validation jobs, and uses the view model's SelectedJob rather than
        /// the list selection. It reads the project settings XML from the job folder, then fills a
        /// four-column string table (relative path, target path, type, name) from the project's
        /// batch file. It opens a MainApp.MainWindow modally with that table and the project's
        /// connection details, then disposes the table and restores the application's main window.
        /// </summary>
        private async void AddTask()
        {
            try
            {
                object item = lvProcessItems.SelectedItem;
                DashBoardViewModel _dashBoardViewModel = (DashBoardViewModel)this.DataContext;
                if (_dashBoardViewModel.SelectedJob.JobType == JobType.DataValidation)
                {
                    ProjectSettings settingsInternal = await XmlSerializationManager<ProjectSettings>.DeserializeAsync(
                        System.IO.Path.Combine(_dashBoardViewModel.SelectedJob.ProjectFilePath, DashBoarConstants.PROJECTSETTINGS_FILENAME));

                    DataTable dt = new DataTable();
                    dt.Columns.Add(new DataColumn(DashBoarConstants.EXPORT_RELATIVEPATH, typeof(string)));
                    dt.Columns.Add(new DataColumn(DashBoarConstants.EXPORT_TARGETPATH, typeof(string)));
                    dt.Columns.Add(new DataColumn(DashBoarConstants.EXPORT_TYPE, typeof(string)));
                    dt.Columns.Add(new DataColumn(DashBoarConstants.EXPORT_NAME, typeof(string)));

                    // A batch file that is missing or fails partway still lets the window open,
                    // with only the rows read before the failure; the read error is logged.
                    try
                    {
                        string batchFilePath = settingsInternal.BatchFile;
                        if (File.Exists(batchFilePath))
                        {
                            using (BatchFile batchFile = new BatchFile(batchFilePath))
                            {
                                bool opened = await batchFile.PrepareAsync();
                                if (opened && batchFile.BeginReading())
                                {
                                    while (batchFile.FetchNextEntity())
                                    {
                                        CMPackageCloudImportEntity bathcEntity = batchFile.CurrentEntity;
                                        string sourcePATH = string.Empty;
                                        string sourceitemType = bathcEntity.SourceItemType;
                                        // Site entries use the project's SourceUrl as their source
                                        // path, while every other item type keeps its own
                                        // SourcePath.
                                        if (sourceitemType == SharePoint.ItemTypes.Site)
                                        {
                                            sourcePATH = settingsInternal.SourceUrl;
                                        }
                                        else
                                        {
                                            sourcePATH = bathcEntity.SourcePath;
                                        }
                                        string targetPath = bathcEntity.TargetPath;

                                        // The name column is the last '/' segment of SourcePath.
                                        // Example: "sites/hr/Docs/a.docx" splits into 4 parts and
                                        // gives "a.docx"; a path ending in '/' gives an empty
                                        // name.
                                        string[] sourceName = bathcEntity.SourcePath.Split('/');
                                        int Length = sourceName.Count();

                                        dt.Rows.Add(
                                                    sourcePATH,
                                                    targetPath,
                                                    sourceitemType, sourceName[Length-1]);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_READBATCHFILE, DashBoarConstants.BATCHFILE_READERROR, ex.Message);
                    }

                    // The current main window is captured before the new window is created so it
                    // can be put back afterwards.
                    Window mainObj = System.Windows.Application.Current.MainWindow;

                    MainApp.MainWindow frm = new MainApp.MainWindow(){
                        TaskName = _dashBoardViewModel.SelectedJob.ProjectName,
                        ExportItems = dt,
                        SourceUrl = settingsInternal.SourceUrl,
                        TargetUrl = settingsInternal.Url,
                        TargetAuthenticationMode = "Online",
                        SourceAuthenticationMode = settingsInternal.profileManager.SourceAuthenticationModeName(),
                        SourceUserName = settingsInternal.profileManager.SourceProfileName,
                        FolderPath = _dashBoardViewModel.SelectedJob.ProjectFilePath,
                        SettingsFolderPath = Pelvera.DocKIT.Core.Product.SettingsFolderPath,
                        Owner = mainObj
                    };

                    var mainWindow = Window.GetWindow(this);
                    var helper = new WindowInteropHelper(frm);
                    helper.Owner = new WindowInteropHelper(mainWindow).Handle;

                    frm.ShowDialog();
                    dt.Dispose();

                    // Restores Application.Current.MainWindow to the captured window, so code that
                    // casts it to DockitMigrator.MainWindow, such as ResetDataContext and
                    // MigrateProjects, still finds the host window.
                    System.Windows.Application.Current.MainWindow = mainObj;
                    settingsInternal = null;
                    dt = null;
                }
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_ADDTASK, ex.Message);
            }
        }

        /// <summary>
        /// Dispatches on the menu item's header text, which must equal one of the three menu
        /// constants exactly; any other header does nothing.
        /// </summary>
        private void ContextMenu_Click(object sender, RoutedEventArgs e)
        {
            string header = (sender as MenuItem).Header.ToString();
            if (header == DashBoarConstants.MENU_ACTIVITYLOG)
            {
                ActivityLog();
            }
            else if (header == DashBoarConstants.MENU_MIGRATE)
            {
                MigrateProjects();
            }
            else if (header == DashBoarConstants.MENU_DELETE)
            {
                DeleteTask();
            }
        }

        private void MI_ActivityLog(object sender, RoutedEventArgs e)
        {
            try
            {
                ActivityLog();
            }
            catch
            { }
        }

        /// <summary>
        /// Opens the details view for the selected item through the view model; any exception is
        /// dropped silently.
        /// </summary>
        private void ActivityLog()
        {
            try
            {
                object item = lvProcessItems.SelectedItem;
                DashBoardViewModel _dashBoardViewModel = (DashBoardViewModel)this.DataContext;
                if (_dashBoardViewModel != null)
                {
                    _dashBoardViewModel.GetProjectDetails(item);
                }
            }
            catch
            { }
        }

        void MigrateProject(object sender, RoutedEventArgs e)
        {
            try
            {
                MigrateProjects();
            }
            catch
            { }
        }

        /// <summary>
        /// Takes the view model from DataContext and sets the field, DataContext and the main view
        /// model to it, then runs the main view model's RunJob command on the selected item. It
        /// only runs when the host frame shows a MainPage with a view model, and any exception is
        /// dropped silently.
        /// </summary>
        void MigrateProjects()
        {
            try
            {
                object item = lvProcessItems.SelectedItem;
                DashBoardViewModel dashBoardViewModel = (DashBoardViewModel)this.DataContext;
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).hyperLinkFrame.Content as MainPage;
                if (mainPage != null && mainPage._mainViewModel != null)
                {
                    _dashBoardViewModel = dashBoardViewModel;
                    this.DataContext = dashBoardViewModel;
                    mainPage._mainViewModel.DashBoardVModel = dashBoardViewModel;
                    mainPage._mainViewModel.RunJob.Execute(item);
                }
            }
            catch
            { }
        }

        private void DeleteTask_Click(object sender, RoutedEventArgs e)
        {
            DeleteTask();
        }

        /// <summary>
        /// Asks for Yes/No confirmation naming the view model's SelectedJob, then deletes that job
        /// by project name and clears SelectedJobName. Answering No changes nothing, and
        /// exceptions, such as one from a missing SelectedJob, are dropped silently.
        /// </summary>
        private void DeleteTask()
        {
            try
            {
                object item = lvProcessItems.SelectedIndex;
                object item1 = lvProcessItems.SelectedItem;
                DashBoardViewModel _dashBoardViewModel = (DashBoardViewModel)this.DataContext;

                if (System.Windows.MessageBox.Show(String.Format(DashBoarConstants.DELETETASKMSG, (_dashBoardViewModel.SelectedJob.ProjectName)), Product.FullName, System.Windows.MessageBoxButton.YesNo
                        , System.Windows.MessageBoxImage.Question) == System.Windows.MessageBoxResult.Yes)
                {
                    _dashBoardViewModel.DeleteJob(_dashBoardViewModel.SelectedJob.ProjectName);
                    _dashBoardViewModel.SelectedJobName = "";
                }
            }
            catch
            { }
        }

        /// <summary>
        /// A left mouse press on the icon opens its context menu. Marking the event handled stops
        /// it from going on to handlers higher up the element tree.
        /// </summary>
        private void settingsIconPath_MouseDown(object sender, MouseButtonEventArgs e)
        {
            (sender as System.Windows.Shapes.Path).ContextMenu.IsOpen = true;
            e.Handled = true;
        }

        private void PathIconMenus_MouseDown(object sender, MouseButtonEventArgs e)
        {
            (sender as System.Windows.Shapes.Path).ContextMenu.IsOpen = true;
            e.Handled = true;
        }

        private void cmbShowSettings_Handler(object sender, RoutedEventArgs e)
        {
        }

        private void groupByChecked_Unchecked(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// The button's Tag holds the state of the groups. When it reads GROUPS_EXPANDED, all
        /// groups collapse, the image switches to expand-all and the Tag becomes GROUPS_COLLAPSED;
        /// any other Tag expands all groups and switches back. The button's content must be a
        /// StackPanel whose first child is the Image.
        /// </summary>
        private void ExpandCollapseGroups_Click(object sender, RoutedEventArgs e)
        {
            Button button = sender as Button;
            Image buttonImage = (button.Content as StackPanel).Children[0] as Image;

            if (button.Tag.ToString() == DashBoarConstants.GROUPS_EXPANDED)
            {
                SetGroupsExpanded(false);
                buttonImage.Source = Resources[DashBoarConstants.EXPANDALL_IMAGE] as DrawingImage;
                button.Tag = DashBoarConstants.GROUPS_COLLAPSED;
                return;
            }

            SetGroupsExpanded(true);
            buttonImage.Source = Resources[DashBoarConstants.COLLAPSEALL_IMAGE] as DrawingImage;
            button.Tag = DashBoarConstants.GROUPS_EXPANDED;
        }

        /// <summary>
        /// Expands or collapses every group. It relies on the list's visual tree: the StackPanel
        /// returned by VisualTree.GetDescendantByType must hold the GroupItems, and each group's
        /// template must contain an Expander. Groups that are not generated yet are not changed.
        /// </summary>
        private void SetGroupsExpanded(bool isExpanded)
        {
            StackPanel groupsPanel = (StackPanel)VisualTree.GetDescendantByType(lvProcessItems, typeof(StackPanel));
            foreach (object child in groupsPanel.Children)
            {
                Expander expander = (Expander)VisualTree.GetDescendantByType(child as GroupItem, typeof(Expander));
                expander.IsExpanded = isExpanded;
            }
        }

        /// <summary>
        /// Enables the project actions whenever the list has at least one item, whether or not one
        /// is selected; SelectionChanged later narrows this to having a selection.
        /// </summary>
        public void InvalidateActions()
        {
            btnGetProjectSettings.IsEnabled = lvProcessItems != null && lvProcessItems.Items.Count > 0;
            mi_GetProjectDetails.IsEnabled = lvProcessItems != null && lvProcessItems.Items.Count > 0;
            mi_GetProjectSettings.IsEnabled = lvProcessItems != null && lvProcessItems.Items.Count > 0;
            mi_MigrateProject.IsEnabled = lvProcessItems != null && lvProcessItems.Items.Count > 0;
            mi_ResetStatus.IsEnabled = lvProcessItems != null && lvProcessItems.Items.Count > 0;
        }

        /// <summary>
        /// Shows the selected job's history on the main page and selects the pre-migration link,
        /// unless the view model's static _isFromDashBoard flag is set, in which case it returns
        /// without changes. Errors, such as a missing main page or SelectedJob, are logged with a
        /// new Guid.
        /// </summary>
        private void LblViewDetails_MouseDown(object sender, RoutedEventArgs e)
        {
            try
            {
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).hyperLinkFrame.Content as MainPage;

                var item = lvProcessItems.SelectedItem;
                DashBoardViewModel _dashBoardViewModel = (DashBoardViewModel)this.DataContext;

                if (DashBoardViewModel._isFromDashBoard == true)
                {
                    return;
                }

                mainPage.projectHistoriesView.ProjectName = _dashBoardViewModel.SelectedJob.ProjectName;

                ProjectHistoriesViewModel _projectHistoriesViewModel = new ProjectHistoriesViewModel(new ProjectHistoriesModel(), null);
                // The project name is set on the histories view before its job instance is loaded.
                mainPage.projectHistoriesView.GetJobInstance(_dashBoardViewModel.SelectedJob.ProjectName);

                mainPage.hlbPreMigration.IsSelected = true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DashBoarConstants.CATEGORY_UX, DashBoarConstants.PROCESSID_LBLVIEWDETAILS, ex.Message);
            }
        }
    }
}
