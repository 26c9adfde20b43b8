/*
 * Code-behind for the permission mapping screen, whose DataContext is expected to be a
 * PermissionMappingViewModel. Its handlers cast that DataContext and pass user actions to the view
 * model. Most edits also set the static SharePointOnlineItemsViewModel._isDirty flag. Refresh
 * gives the view model a new cancellation token source before it reloads either the children or
 * everything. The template actions reach MainPage through the main window's pageFrame, clear its
 * MessageBorderContainer and insert a save or browse view. They pick SharePoint mode from the job
 * category for new jobs and from the saved job type for existing ones. Errors are logged through
 * LogService's active writer with an empty Guid.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Animation;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for PermisssionMappingView.xaml
    /// </summary>
    public partial class PermissionMappingView : UserControl
    {

        /// <summary>
        /// Set only by DisplayExistingMappingTemplate, to true when the current job is a SharePoint
        /// job; it stays false until that method reaches its mode decision.
        /// </summary>
        private bool _isTemplateView = false;
        public PermissionMappingView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Read-only view of the mode last chosen in DisplayExistingMappingTemplate;
        /// BrowseTemplate_Click computes its own local flag and does not change this value.
        /// </summary>
        public bool IsSPTemplate
        {
            get
            {
                return _isTemplateView;
            }
        }

        private void UserPermissions_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        /// <summary>
        /// Reloads only the children, through Refresh(true).
        /// </summary>
        private void btnBackConnect_Click(object sender, RoutedEventArgs e)
        {
            Refresh(true);
        }

        /// <summary>
        /// With canRefresh true the view model runs LoadChildren(true); with false it runs a full
        /// Load(). Nothing happens when the DataContext is not a PermissionMappingViewModel, and
        /// any exception is logged under the name "Refresh".
        /// </summary>
        public void Refresh(bool canRefresh)
        {
            try
            {
                PermissionMappingViewModel source = (this.DataContext as PermissionMappingViewModel);
                if (source != null)
                {
                    // A new CancellationTokenSource starts uncancelled, so the load that follows
                    // gets a token that no earlier cancellation has tripped.
                    source.ChildrenCancelToken = new System.Threading.CancellationTokenSource();

                    if (canRefresh)
                    {
                        source.LoadChildren(true);
                    }
                    else
                    {
                        source.Load();
                    }

                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, this.GetType().Name, "Refresh", ex.Message);
            }
        }

        /// <summary>
        /// Accepts every item, so the collection view shows all user permissions unfiltered.
        /// </summary>
        private void UserPermissions_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        /// <summary>
        /// Moves on to the final stage only when HasDuplicatePermissions returns false; if
        /// duplicates exist, this handler leaves the screen as it is.
        /// </summary>
        private void BackToDashboardView(object sender, RoutedEventArgs e)
        {
            // MainPage is the Content of the main window's pageFrame; the other template and
            // navigation handlers reach it the same way.
            MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);
            if (!mainPage._mainViewModel.HasDuplicatePermissions())
            {
                mainPage._mainViewModel.DisplayFinalStageView();
            }
        }

        /// <summary>
        /// The clicked Border's Tag carries the SourcePermission for that row. The dirty flag is
        /// set before ChangeSourcePermission is called. If the sender is not a Border, the tag is
        /// not a SourcePermission, or there is no view model, nothing happens.
        /// </summary>
        private void tglbutton_Click(object sender, MouseButtonEventArgs e)
        {
            try
            {
                Border b = sender as Border;
                if (b != null)
                {
                    SourcePermission t = b.Tag as SourcePermission;
                    if (t != null)
                    {
                        PermissionMappingViewModel source = (this.DataContext as PermissionMappingViewModel);
                        if (source != null)
                        {
                            SharePointOnlineItemsViewModel._isDirty = true;
                            source.ChangeSourcePermission(t);
                        }
                    }
                }
            }
            catch (Exception ex) { }
        }

        /// <summary>
        /// Marks the data dirty, then calls ChangeTargetPermissionName, which takes no argument, so
        /// nothing from the clicked checkbox is passed directly.
        /// </summary>
        private void CheckBox_Click(object sender, RoutedEventArgs e)
        {
            PermissionMappingViewModel source = (this.DataContext as PermissionMappingViewModel);
            if (source != null)
            {
                SharePointOnlineItemsViewModel._isDirty = true;
                source.ChangeTargetPermissionName();
            }
        }

        /// <summary>
        /// The grid's Tag holds the PermissionMappingModel of its row, and that model is passed to
        /// SelectedCurrentItemCommand. A tag of any other type is ignored.
        /// </summary>
        private void Grid_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {

            try
            {
                Grid grid = (sender as Grid);
                if (grid != null)
                {
                    object tag = (grid as Grid).Tag;
                    var model = ((this.DataContext as PermissionMappingViewModel));
                    if (model != null)
                    {
                        var ModelTag = (tag as PermissionMappingModel);
                        if(ModelTag != null)
                        {
                            model.SelectedCurrentItemCommand.Execute(ModelTag);
                        }
                        
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Accepts every target permission, leaving the view unfiltered.
        /// </summary>
        private void TargetPermissions_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void PermissionItems_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {



        }

        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {

        }

        private void AdditionalProp_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// Any TextBox edit marks the data dirty; the text itself is not read here.
        /// </summary>
        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {

                if (sender is TextBox)
                {
                    SharePointOnlineItemsViewModel._isDirty = true;
                }
            }
            catch (Exception ex)
            {

            }
        }

        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// Sets the dirty flag unconditionally, then does a full load through Refresh(false) only
        /// when PermissionItems is empty. For example, with three items present it reloads nothing.
        /// </summary>
        private void LoadIfEmpty()
        {
            try
            {
                SharePointOnlineItemsViewModel._isDirty = true;
                PermissionMappingViewModel settings = (this.DataContext as PermissionMappingViewModel);
                if (settings != null && settings.PermissionItems.Count == 0)
                {
                    Refresh(false);
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, this.GetType().Name, "LoadIfEmpty", ex.Message);
            }
        }

        /// <summary>
        /// Clear runs before AddNewItem, so the new item goes into the emptied list rather than
        /// being removed by the clear. Failures are logged under the name "AddNewSource".
        /// </summary>
        private void _clear_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SharePointOnlineItemsViewModel._isDirty = true;
                PermissionMappingViewModel settings = (this.DataContext as PermissionMappingViewModel);
                if (settings != null)
                {
                    settings.Clear();
                    settings.AddNewItem();
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, this.GetType().Name, "AddNewSource", ex.Message);
            }
        }

        /// <summary>
        /// Shares SaveAsTemplate with Button_Click.
        /// </summary>
        private void UseSavedMappingTemplate_Click(object sender, RoutedEventArgs e)
        {
            SaveAsTemplate();
        }

        /// <summary>
        /// Builds TemplateContent pairs only from rows whose source and target names are both
        /// non-empty. For example, rows A→B and C→(empty) yield one pair, A→B. If no row qualifies,
        /// the method returns before the popup is made visible and before any view is inserted.
        /// </summary>
        private void DisplayExistingMappingTemplate(object sender, RoutedEventArgs e)
        {
            try
            {
                MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);

                // Old popup content is removed before the qualifying rows are checked, so the
                // container is cleared even when the method then returns early.
                if (mainPage.MessageBorderContainer.Children.Count > 0)
                {
                    mainPage.MessageBorderContainer.Children.Clear();
                }
                IEnumerable<PermissionMappingModel> savedTemplateItemsReady = (this.DataContext as PermissionMappingViewModel).PermissionItems.Where(x => !string.IsNullOrEmpty(x.SourcePermissionName) && !string.IsNullOrEmpty(x.TargetPermissionName));
                List<TemplateContent> savedTemplateItems = savedTemplateItemsReady.Select(x => new TemplateContent(x.SourcePermissionName, x.TargetPermissionName)).ToList();
                if (savedTemplateItems.Count == 0)
                {
                    return;
                }
                mainPage.popUpMessages.Visibility = Visibility.Visible;
                SaveAsTemplateView userTemp = new SaveAsTemplateView();
                // For a new job the SharePoint decision compares JobCategoryText with
                // MigrationConstants.SharePoint. For an existing job it uses the saved settings'
                // MigrationJobType.
                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel.JobCategoryText == MigrationConstants.SharePoint)
                    {
                        _isTemplateView = true;
                    }
                    else
                    {
                        _isTemplateView = false;
                    }
                }
                else
                {
                    if (mainPage._mainViewModel._settings.MigrationJobType == Core.Settings.JobType.SharePoint)
                    {
                        _isTemplateView = true;
                    }
                    else
                    {
                        _isTemplateView = false;
                    }

                }
                // The view receives the template category, the collected pairs and the SharePoint
                // flag, and is inserted at index 0 of the container.
                userTemp.Load(TemplateCategory.PermissionMappingTemplates, savedTemplateItems, _isTemplateView);
                mainPage.MessageBorderContainer.Children.Insert(0, userTemp);


            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, this.GetType().Name,
                    "DisplayExistingMappingTemplate", ex.Message);
            }
        }

        /// <summary>
        /// Opens the template browser. The popup is shown and cleared first, the SharePoint flag is
        /// worked out as in DisplayExistingMappingTemplate, and a LoadAllTemplatesViewModel for
        /// permission mapping templates is set as the view's DataContext. That view model is loaded
        /// before the view is inserted. Failures are logged under the name "AddNewType".
        /// </summary>
        private void BrowseTemplate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                bool isTemplateViewTypevalue = false;
                MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);
                // The popup is made visible before anything else here, whereas
                // DisplayExistingMappingTemplate waits until it knows there are items to save.
                mainPage.popUpMessages.Visibility = Visibility.Visible;
                if (mainPage.MessageBorderContainer.Children.Count > 0)
                {
                    mainPage.MessageBorderContainer.Children.Clear();
                }

                PermissionMappingViewModel permissionMappingViewModel = (this.DataContext as PermissionMappingViewModel);
                var loadAllTemplatesView = new LoadAllTemplatesView();
                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel.JobCategoryText == MigrationConstants.SharePoint)
                    {
                        isTemplateViewTypevalue = true;
                    }
                    else
                    {
                        isTemplateViewTypevalue = false;
                    }
                }
                else
                {
                    if (mainPage._mainViewModel._settings.MigrationJobType == Core.Settings.JobType.SharePoint)
                    {
                        isTemplateViewTypevalue = true;
                    }
                    else
                    {
                        isTemplateViewTypevalue = false;
                    }

                }
                LoadAllTemplatesViewModel loadAllTemplatesViewModel = new LoadAllTemplatesViewModel(TemplateCategory.PermissionMappingTemplates, MigrationConstants.PermissionMappingTemplate, isTemplateViewTypevalue);
                loadAllTemplatesView.DataContext = loadAllTemplatesViewModel;
                loadAllTemplatesViewModel.Load();
                mainPage.MessageBorderContainer.Children.Insert(0, loadAllTemplatesView);


            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, this.GetType().Name,
                    "AddNewType", ex.Message);
            }
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            SaveAsTemplate();
        }


        /// <summary>
        /// Because this is async void, callers cannot await it; exceptions are caught and logged
        /// here under the name "AddNewSource". When an explorer view exists, a SharePointExplorer
        /// in the first region slot only triggers Refresh(true). Any other explorer is reconnected
        /// with ConnectWithEditMode(true).
        /// </summary>
        private async void SaveAsTemplate()
        {
            try
            {
                MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);

                if (mainPage._mainViewModel.ExplorerView is not null)
                {
                    // Reading Children[0] needs at least one child in ExplorerRegion; with an
                    // empty region the indexer throws, and the catch below logs the exception.
                    if (mainPage._mainViewModel.ExplorerView.ExplorerRegion.Children[0] is not SharePointExplorer)
                        await mainPage._mainViewModel.ExplorerView.ConnectWithEditMode(true);
                    else
                        this.Refresh(true);
                }
                else
                {
                    await mainPage._mainViewModel.ExplorerView.ConnectWithEditMode(true);
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, this.GetType().Name, "AddNewSource", ex.Message);
            }
        }
    }
}
