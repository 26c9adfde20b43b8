/*
 * Runs the settings page of a migration project. The page shows a grouped list of setting
 * categories and, once one is picked, a detail pane that hosts that category's editor. A click on
 * a category passes its label to GetCategoryName, which turns it into an enum value, and then to
 * DisplaySettingsView, which calls one Display*View method. That method fetches or creates the
 * category's view model on the main view model, binds a new view to it and makes that view the
 * only child of detailGrid. The view models are kept on the main view model and only the views are
 * rebuilt, so edits survive moving between categories. LoadScheduleSettings guards every
 * navigation: while the scheduler editor is shown with scheduling checked, leaving it is blocked
 * unless its temporary schedule saves.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using DockitMigrator;
using System.Windows.Data;
using QuanoVex;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for Settings.xaml
    /// </summary>
    public partial class Settings : Page
    {
        /// <summary>
        /// The nine category labels offered for a job whose MigrationJobType is JobType.Migration,
        /// in display order. Each label must also appear in GetCategoryName, or clicking it opens
        /// the metadata file editor, which is that method's fallback.
        /// </summary>
        string[] SettingItems = {
                                   DockITStrings.TaskSettingsTypes_MetadataFile,                                               
                                   DockITStrings.TaskSettingsTypes_FileSettings,
                                   DockITStrings.TaskSettingsTypes_RenamingRules,                                                                      
                                   DockITStrings.TaskSettingsTypes_PermissionMapping,                                   
                                   DockITStrings.TaskSettingsTypes_UserMapping,                                   
                                   DockITStrings.TaskSettingsTypes_DomainMapping,
                                   DockITStrings.TaskSettingsTypes_ColumnMapping, 
                                   DockITStrings.TaskSettingsTypes_ThresholdConfiguration,
                                   DockITStrings.TaskSettingsTypes_JobScheduler
                               };

        /// <summary>
        /// The seven labels offered for any other job type: the full list without the metadata file
        /// and column mapping entries. The order matches SettingItems so shared categories appear
        /// in the same sequence.
        /// </summary>
        string[] SettingItemsForDocumentMigration = {
                                   DockITStrings.TaskSettingsTypes_FileSettings,
                                   DockITStrings.TaskSettingsTypes_RenamingRules,                                                                      
                                   DockITStrings.TaskSettingsTypes_PermissionMapping,                                   
                                   DockITStrings.TaskSettingsTypes_UserMapping,                                   
                                   DockITStrings.TaskSettingsTypes_DomainMapping,
                                   DockITStrings.TaskSettingsTypes_ThresholdConfiguration,
                                   DockITStrings.TaskSettingsTypes_JobScheduler
                               };

        public Settings()
        {
            this.InitializeComponent();
        }

        #region[Form Events]

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
        }

        #endregion

        # region[Private Methods]

        /// <summary>
        ///  To set Style for Display TaskSettings
        /// </summary>
        private void SetSettingsListUI()
        {
            // Sets up grouping on the category list: a single group style taken from the
            // GroupContainerStyle1 resource, and grouping of the TaskSettingsSource items by the
            // property named in ColumnConstants.GroupOption.
            try
            {
                // Clearing first keeps exactly one group style on the list view, so groups are not
                // wrapped in stacked containers when this runs again.
                SettingsListView.GroupStyle.Clear();
                GroupStyle groupStyle = new GroupStyle();
                groupStyle.ContainerStyle = FindResource("GroupContainerStyle1") as Style;
                SettingsListView.GroupStyle.Add(groupStyle);

                // FindResource throws when the key is missing, and that lands in the catch below.
                // The null test only covers a resource that exists but is not a
                // CollectionViewSource; in that case the method leaves grouping off without
                // logging.
                CollectionViewSource collectionViewSource = FindResource("TaskSettingsSource") as CollectionViewSource;
                if (collectionViewSource == null)
                {
                    return;
                }
                PropertyGroupDescription propertyGroupDescription = new PropertyGroupDescription(ColumnConstants.GroupOption);
                collectionViewSource.GroupDescriptions.Add(propertyGroupDescription); 
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_LoadSettingsList_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Method to Create TraverserSettings list.
        /// </summary>
        private void LoadSettingsList()
        {
            // Rebuilds the main view model's SettingsItems from one of the two label arrays, one
            // SettingsModel per label with its SettingsName set to the label.
            try
            {
                MainViewModel context = this.DataContext as MainViewModel;
                string[] items = null;
                // The old items are cleared on the calling thread before the task starts, so the
                // list is empty until the background task fills it again.
                context.ClearSettingItems();
                // The items are added on a thread-pool task, so this method returns before the
                // list is filled. An exception thrown inside the task is not seen by the catch
                // below, which only covers the setup.
                Task.Run(() =>
                {
                    if (context != null)
                    {
                        // Only JobType.Migration gets the full nine-entry list. Every other job
                        // type, including content and direct migration, gets the seven-entry list.
                        if (context._settings.MigrationJobType == JobType.Migration)
                        {
                            items = SettingItems;
                        }
                        else
                        {
                            items = SettingItemsForDocumentMigration;
                        }

                        foreach (string setting in items)
                        {
                            SettingsModel item = new SettingsModel();
                            item.SettingsName = setting;
                            context.SettingsItems.Add(item);
                        }
                    }
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockITStrings.EventLog_ErrorHeading, DockITStrings.SettingsView_LoadSettingsList_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Handles a click on a category card. The Border's Tag holds the SettingsModel, and its
        /// label decides which editor opens.
        /// </summary>
        private void SettingsList_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // The scheduler editor may still be open with incomplete input. Leaving the handler
            // here keeps that editor on screen instead of replacing it.
            if (!LoadScheduleSettings())
                return;
            
            Border border = sender as Border;
            if (border != null)
            {
                Pelvera.DocKIT.UX.Model.SettingsModel item = border.Tag as Pelvera.DocKIT.UX.Model.SettingsModel;
                if (item != null)
                {
                    // The breadcrumb button is shown before the view switches.
                    // ExpandCollapseDetailView only resizes the category list while this button is
                    // collapsed, so from now on the list keeps its size.
                    this.BreadCrumbToggleButton.Visibility = System.Windows.Visibility.Visible;
                    ChangeView(false);
                    // The item is marked clean each time its editor is opened.
                    item.IsDirty = false;
                    DisplaySettingsView(GetCategoryName(item.SettingsName));
                }
            }
        }

        /// <summary>
        /// Returns false only when the scheduler editor is the current detail view, its scheduled
        /// box is checked and SaveTempScheduleSettings reports failure. Every other case returns
        /// true: no detail view, a different editor, or an unchecked box. The callers treat false
        /// as "stay here", either by returning early or by marking the mouse event handled.
        /// </summary>
        public bool LoadScheduleSettings()
        {
            // Looking only at index 0 works because every Display*View method clears detailGrid
            // and inserts its view at position 0, so the current editor is always the first and
            // only child.
            if (detailGrid.Children.Count > 0)
            {
                JobScheduleView scheduleView = detailGrid.Children[0] as JobScheduleView;
                if (scheduleView != null)
                {                    
                    MainViewModel viewmodel = this.DataContext as MainViewModel;
                    string error = string.Empty;
                    // With scheduling checked, the editor's current input is kept as a temporary
                    // schedule. If saving fails, the caller stays on this editor.
                    if (scheduleView.chkScheduled.IsChecked.Value)
                    {
                        return scheduleView.SaveTempScheduleSettings(ref error);
                    }
                    else
                    {
                        // With scheduling unchecked, both schedule objects are dropped from the
                        // main view model. The next visit to the scheduler therefore creates a
                        // fresh JobScheduleViewModel, and DisplayScheduleView's check on
                        // ScheduleTaskSetting sees null.
                        viewmodel.ScheduleViewModel = null;
                        viewmodel.ScheduleTaskSetting = null;
                       
                    }                    
                }
            }

            return true;
        }

        /// <summary>
        /// Switches between the two layouts: true shows the category card list (the wrap panel) and
        /// hides the side detail list, false does the opposite. Exactly one of the two is visible
        /// after either call.
        /// </summary>
        public void ChangeView(bool isWrappanelView)
        {
            try
            {
                if (isWrappanelView)
                {
                    SettingsListView.Visibility = Visibility.Visible;
                    SettingsDetailListView.Visibility = Visibility.Collapsed;
                }
                else
                {
                    SettingsListView.Visibility = Visibility.Collapsed;
                    SettingsDetailListView.Visibility = Visibility.Visible;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockITStrings.EventLog_ErrorHeading, DockITStrings.SettingsView_ChangeView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Maps a displayed label to a TaskSettingsCategory by comparing it, case-insensitively and
        /// culture-invariantly, with each known label in turn. The first match wins. A null, blank
        /// or unknown label falls through to the MetadataFile default, so for example an empty
        /// SettingsName opens the metadata file editor. The method also knows labels that neither
        /// array offers, such as folder traversal, site and list migration, templates, elements and
        /// filter conditions.
        /// </summary>
        private TaskSettingsCategory GetCategoryName(string selectedType)
        {
            TaskSettingsCategory category = TaskSettingsCategory.MetadataFile;
            if (!string.IsNullOrWhiteSpace(selectedType))
            {
                if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_MetadataFile, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.MetadataFile;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_FileSettings, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.FileSettings;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_FolderTraversal, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.FolderTraversal;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_SiteMigration, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.SiteMigration;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_ListMigration, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.ListMigration;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_SiteandListTemplateProvisioning, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.SiteandListTemplates;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_RenamingRules, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.RenamingRules;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_SharePointElements, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.SharePointElements;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_PermissionMapping, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.PermissionMapping;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_UserMapping, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.UserMapping;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_DomainMapping, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.DomainMapping;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_ColumnMapping, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.ColumnMapping;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_FilterCondition, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.FilterCondition;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_ThresholdConfiguration, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The threshold configuration label maps to PerformanceTuner, which
                    // DisplaySettingsView sends to DisplayPerformTunerView.
                    category = TaskSettingsCategory.PerformanceTuner;
                }
                else if (string.Equals(selectedType, DockITStrings.TaskSettingsTypes_JobScheduler, StringComparison.InvariantCultureIgnoreCase))
                {
                    category = TaskSettingsCategory.JobScheduler;
                }
            }
            return category;
        }

        /// <summary>
        /// Sends a category to its editor-building method. Nothing happens unless the page's
        /// DataContext is a MainViewModel, and a category with no branch here is silently ignored.
        /// </summary>
        private void DisplaySettingsView(TaskSettingsCategory category)
        {
            try
            {
                if (this.DataContext is MainViewModel)
                {
                    if (category == TaskSettingsCategory.MetadataFile)
                    {
                        DisplayMetadataFileView();
                    }
                    else if (category == TaskSettingsCategory.FileSettings)
                    {
                        DisplayFileSettingsView();
                    }
                    else if (category == TaskSettingsCategory.FolderTraversal)
                    {
                        // The folder, site and list categories share one editor,
                        // ItemsToImportView. The TraverserCategory argument decides which fields
                        // it shows.
                        DisplayTraverserTaskView(TraverserCategory.Folder);
                    }
                    else if (category == TaskSettingsCategory.SiteMigration)
                    {
                        DisplayTraverserTaskView(TraverserCategory.Site);
                    }
                    else if (category == TaskSettingsCategory.ListMigration)
                    {
                        DisplayTraverserTaskView(TraverserCategory.List);
                    }
                    else if (category == TaskSettingsCategory.SiteandListTemplates)
                    {
                        DisplaySiteListTemplateView();
                    }
                    else if (category == TaskSettingsCategory.RenamingRules)
                    {
                        DisplayRenamingRulesView();
                    }
                    else if (category == TaskSettingsCategory.SharePointElements)
                    {
                        DisplaySPElementsView();
                    }
                    else if (category == TaskSettingsCategory.PermissionMapping)
                    {
                        DisplayPermissionMappingView();
                    }
                    else if (category == TaskSettingsCategory.UserMapping)
                    {
                        DisplayUserMappingView();
                    }
                    else if (category == TaskSettingsCategory.DomainMapping)
                    {
                        DisplayDomainMappingView();
                    }
                    else if (category == TaskSettingsCategory.ColumnMapping)
                    {
                        DisplayColumnMappingView();
                    }
                    else if (category == TaskSettingsCategory.PerformanceTuner)
                    {
                        DisplayPerformTunerView();
                    }
                    else if (category == TaskSettingsCategory.FilterCondition)
                    {
                        DisplayFilterConditionView();
                    }
                    else if (category == TaskSettingsCategory.JobScheduler)
                    {
                        DisplayScheduleView();
                    }

                }
            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Builds the import-items editor for the folder, site or list category. It reuses or
        /// creates the shared ItemsToImportViewModel and places the editor in the detail pane.
        /// </summary>
        private void DisplayTraverserTaskView(TraverserCategory category)
        {
            try
            {
                ItemsToImportView itemsToImportView = new ItemsToImportView();
                // Editors reach the main view model through the window's frame content rather than
                // this page's DataContext. If the frame does not hold a MainPage, the first use of
                // mainWindow throws and the catch logs it.
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                itemsToImportView.ChangeView(category);
                {
                    // In the settings pane the server and timer sections are always hidden. Only
                    // one of the list-name and site-name sections is shown: the list category
                    // shows the list name, folder and site show the site name.
                    itemsToImportView.SPServersGrid.Visibility = System.Windows.Visibility.Collapsed;
                    itemsToImportView.timerTraverserGrid.Visibility = System.Windows.Visibility.Collapsed;

                    if (category == TraverserCategory.List)
                    {
                        itemsToImportView.grdListName.Visibility = System.Windows.Visibility.Visible;
                        itemsToImportView.grdSiteName.Visibility = System.Windows.Visibility.Collapsed;
                    }
                    else
                    {
                        itemsToImportView.grdListName.Visibility = System.Windows.Visibility.Collapsed;
                        itemsToImportView.grdSiteName.Visibility = System.Windows.Visibility.Visible;
                    }
                }

                itemsToImportView.DataContext = null;
                if (mainWindow._mainViewModel.ItemsToImportViewModel != null)
                {
                    // ImportItems is set to null before being set to the main view model's current
                    // collection, so the assignment is a change even when it is the same
                    // collection as before.
                    mainWindow._mainViewModel.ItemsToImportViewModel.ImportItems = null;
                    mainWindow._mainViewModel.ItemsToImportViewModel.ImportItems = mainWindow._mainViewModel.ImportItems;

                    // BindFSAddedItems is started on a thread-pool task and not awaited. The view
                    // is bound and shown straight away, and its items may fill in afterwards.
                    Task.Run(async () =>
                    {
                        await mainWindow._mainViewModel.ItemsToImportViewModel.BindFSAddedItems(false, category);
                    });
                    itemsToImportView.DataContext = mainWindow._mainViewModel.ItemsToImportViewModel;
                }
                else
                {
                    // On the first visit the view model is built directly from the project
                    // settings and import items and stored on the main view model. Later visits
                    // take the branch above.
                    itemsToImportView.DataContext = mainWindow._mainViewModel.ItemsToImportViewModel = new ViewModel.ItemsToImportViewModel(mainWindow._mainViewModel._settings, mainWindow._mainViewModel.ImportItems, false, category);
                }
                // If any import item has a non-blank NewFolderPath, the editor switches to its
                // new-folder layout. An item with a null, empty or whitespace path does not count.
                Pelvera.DocKIT.UX.Model.ItemsToImportModel importItemsTemp = mainWindow._mainViewModel.ImportItems.Where(importItem => !string.IsNullOrWhiteSpace(importItem.NewFolderPath)).FirstOrDefault();
                if (importItemsTemp != null)
                {
                    itemsToImportView.ChangeNewFolderView();
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, itemsToImportView);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockITStrings.Importer_EventLog_ErrHeading, DockITStrings.ExportBrowser_InitializeTreeHeirarichy_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the metadata file editor. Its view model is filled from the project's saved
        /// metadata file only on the first visit; later visits reuse it as it was left.
        /// </summary>
        private void DisplayMetadataFileView()
        {
            try
            {
                // Here the main view model comes from this page's DataContext. If that is not a
                // MainViewModel, the next access throws and the error is logged.
                MainViewModel viewmodel = this.DataContext as MainViewModel;
                MetadataListView view = new MetadataListView();
                view.Animate(0);
                if (viewmodel.MetadataListViewModel == null)
                {
                    viewmodel.MetadataListViewModel = new MetadataListViewModel();
                    viewmodel.MetadataListViewModel._settings = viewmodel._settings;
                    // The saved file only preloads the editor when its FilePath is non-null.
                    // Otherwise the new view model starts empty.
                    if (viewmodel._settings.MetadataFile.FilePath != null)
                    {
                        System.Windows.Media.Imaging.BitmapSource fileIcon = FileIconCache.GetFileImage(viewmodel._settings.MetadataFile.FilePath);
                        viewmodel.MetadataListViewModel.MetadataFileIcon = fileIcon;
                        viewmodel.MetadataListViewModel.MetadataFileName = viewmodel._settings.MetadataFile.FileName;
                        viewmodel.MetadataListViewModel.MetadataFilePath = viewmodel._settings.MetadataFile.FilePath;
                        // GetSheets must run before the sheet lookup below, because that lookup
                        // searches MetadataSheets, which this call fills.
                        viewmodel.MetadataListViewModel.GetSheets();
                        viewmodel.MetadataListViewModel.MetadataSheetNameValue = viewmodel._settings.MetadataFile.SheetName;
                        viewmodel.MetadataListViewModel.DisplaySheetName(viewmodel.MetadataListViewModel.MetadataSheetNameValue);
                        Pelvera.DocKIT.Core.Utilities.FileSystemInfoCache fileInfo = new Pelvera.DocKIT.Core.Utilities.FileSystemInfoCache(viewmodel.MetadataListViewModel.MetadataFilePath, System.IO.FileAttributes.Normal);
                        // Extension.Substring(1) drops the leading dot, so a path ending in
                        // ".xlsx" gives "xlsx". A file with no extension would make Substring
                        // throw, which the catch logs.
                        SPListViewMetadataItem spMetadataItem = new SPListViewMetadataItem(viewmodel.MetadataListViewModel.MetadataFileName, viewmodel.MetadataListViewModel.MetadataFilePath, fileInfo.Extension.Substring(1), fileIcon);
                        viewmodel.MetadataListViewModel.SPMetadataCollection.Add(spMetadataItem);
                        // The saved sheet name is matched against each sheet name after trimming
                        // the sheet's name only, with an ordinal, case-sensitive comparison. If
                        // nothing matches, SelectedSheetName becomes null.
                        var excelSheet = viewmodel.MetadataListViewModel.MetadataSheets.Where(sheet => string.Equals(sheet.SheetName.Trim(), viewmodel.MetadataListViewModel.MetadataSheetNameValue)).FirstOrDefault();
                        viewmodel.MetadataListViewModel.SelectedSheetName = excelSheet;
                    }
                }
                view.DataContext = viewmodel.MetadataListViewModel;

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_MetadataFileView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the file settings editor around the shared FileSettingsViewModel. The first visit
        /// creates it from project settings; later visits refresh it.
        /// </summary>
        private void DisplayFileSettingsView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                FileSettingsView view = new FileSettingsView();
                // Content migration jobs hide the author/editor migration option. Other job types
                // leave it as the view defines it.
                if (mainWindow._mainViewModel._settings.MigrationJobType == JobType.ContentMigration)
                {
                    view.migrateAuthorEditor.Visibility = System.Windows.Visibility.Collapsed;
                }
                if (mainWindow._mainViewModel.FileSettingsViewModel == null)
                {
                    mainWindow._mainViewModel.FileSettingsViewModel = new FileSettingsViewModel(mainWindow._mainViewModel._settings);

                    // GetFileProperties runs only when the view model is first created. Later
                    // visits go through BindUpdatedValues instead.
                    mainWindow._mainViewModel.FileSettingsViewModel.GetFileProperties();

                    view.DataContext = null;
                    view.DataContext = mainWindow._mainViewModel.FileSettingsViewModel;
                }
                else
                {
                    // BindUpdatedValues receives the current view model, and its result replaces
                    // that view model on the main view model. Whatever object it returns is what
                    // the view binds to.
                    mainWindow._mainViewModel.FileSettingsViewModel = (mainWindow._mainViewModel.FileSettingsViewModel).BindUpdatedValues(mainWindow._mainViewModel.FileSettingsViewModel);
                    view.DataContext = null;
                    view.DataContext = mainWindow._mainViewModel.FileSettingsViewModel;
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_MetadataFileView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the renaming rules editor. Its view model is created from project settings on the
        /// first visit and reused unchanged afterwards.
        /// </summary>
        private void DisplayRenamingRulesView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                RenamingRulesView view = new RenamingRulesView();
                view.DataContext = null;
                if (mainWindow._mainViewModel.RenamingRulesViewModel != null)
                {
                    view.DataContext = mainWindow._mainViewModel.RenamingRulesViewModel;
                }
                else
                {
                    // The chained assignment stores the new view model on the main view model and
                    // binds it to the view in one step.
                    view.DataContext = mainWindow._mainViewModel.RenamingRulesViewModel = new RenamingRulesViewModel(mainWindow._mainViewModel._settings);
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_RenamingRulesView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the site and list template editor. Only a newly created view model gets the
        /// template file path and a Load call, so later visits show what was loaded the first time.
        /// </summary>
        private void DisplaySiteListTemplateView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                SiteListTemplateView view = new SiteListTemplateView();
                view.DataContext = null;
                if (mainWindow._mainViewModel.SiteandListTemplateViewModel != null)
                {
                    view.DataContext = mainWindow._mainViewModel.SiteandListTemplateViewModel;
                }
                else
                {
                    view.DataContext = mainWindow._mainViewModel.SiteandListTemplateViewModel = new SiteListTemplateViewModel(mainWindow._mainViewModel._settings);
                    // The path is trimmed before it is handed to the view model. A null
                    // SiteandListTemplateFile makes Trim throw, the catch logs it, and no editor
                    // is shown.
                    mainWindow._mainViewModel.SiteandListTemplateViewModel.SiteListTemplateFile = mainWindow._mainViewModel._settings.SiteandListTemplateFile.Trim();
                    mainWindow._mainViewModel.SiteandListTemplateViewModel.Load();
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_SiteandListTemplateView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the column mapping editor. Each visit points its view model at the current
        /// project settings, and columns are reloaded only when none are loaded yet.
        /// </summary>
        private void DisplayColumnMappingView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                ColumnMappingView view = new ColumnMappingView();
                view.DataContext = null;
                // The columnMapping element's Tag holds DirectMigrationMessage for direct
                // migration jobs and an empty string otherwise. It is reset on every visit because
                // the view is new each time.
                if (mainWindow._mainViewModel._settings.MigrationJobType == JobType.DirectMigration)
                {
                    view.columnMapping.Tag = DockITStrings.DirectMigrationMessage;
                }
                else
                {
                    view.columnMapping.Tag = string.Empty;
                }
                if (mainWindow._mainViewModel.ColumnMappingViewModel != null)
                {
                    view.DataContext = mainWindow._mainViewModel.ColumnMappingViewModel;
                    // The existing view model is re-pointed at the current settings object, in
                    // case the main view model's settings have been replaced since its last visit.
                    mainWindow._mainViewModel.ColumnMappingViewModel._projectSettings = mainWindow._mainViewModel._settings;
                    // An empty MappingFileColumns is taken to mean the metadata columns were never
                    // loaded, so CheckAvailabiltyMetadataFileColumns runs again. A filled list is
                    // kept as the user left it.
                    if (mainWindow._mainViewModel.ColumnMappingViewModel.MappingFileColumns.Count == 0)
                    {
                        mainWindow._mainViewModel.ColumnMappingViewModel.CheckAvailabiltyMetadataFileColumns(true, true);
                    }
                }
                else
                {
                    view.DataContext = mainWindow._mainViewModel.ColumnMappingViewModel = new ColumnMappingViewModel(mainWindow._mainViewModel._settings);
                    mainWindow._mainViewModel.ColumnMappingViewModel._projectSettings = mainWindow._mainViewModel._settings;
                    mainWindow._mainViewModel.ColumnMappingViewModel.CheckAvailabiltyMetadataFileColumns(true, true);
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_ColumnMappingView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the permission mapping editor. The shared view model is created once, its
        /// MapDependentsToo flag is refreshed from settings on every visit, and permissions are
        /// loaded only while its list is empty.
        /// </summary>
        private void DisplayPermissionMappingView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                PermissionMappingView view = new PermissionMappingView();
                view.DataContext = null;
                // Content migration jobs swap the two server labels for the source and destination
                // captions. Other job types keep the view's own text.
                if (mainWindow._mainViewModel._settings.MigrationJobType == JobType.ContentMigration)
                {
                    view.rdVersionServer.Text = DockITStrings.Settings_PermissionMappingView_DestinationLblInfo;
                    view.rdFilesServer.Text = DockITStrings.Settings_PermissionMappingView_SourceLblInfo;
                }
                if (mainWindow._mainViewModel.PermissionMappingVM == null)
                {
                    mainWindow._mainViewModel.PermissionMappingVM = new PermissionMappingViewModel();
                }
                view.DataContext = mainWindow._mainViewModel.PermissionMappingVM;
                mainWindow._mainViewModel.PermissionMappingVM.MapDependentsToo = mainWindow._mainViewModel._settings.PermissionSettings.MapEquivalentPermissions;
                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
                // Loading happens after the view is placed in the pane and runs synchronously on
                // this thread. MainViewModel and MigratePermission are set before Clear and Load,
                // so loading sees the current settings.
                if (mainWindow._mainViewModel.PermissionMappingVM.PermissionItems.Count == 0)
                {
                    mainWindow._mainViewModel.PermissionMappingVM.MainViewModel = mainWindow._mainViewModel;
                    mainWindow._mainViewModel.PermissionMappingVM.MigratePermission = mainWindow._mainViewModel._settings.PermissionSettings.MigratePermissions;
                    mainWindow._mainViewModel.PermissionMappingVM.Clear();
                    mainWindow._mainViewModel.PermissionMappingVM.Load();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_LoadingPermissions_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the user mapping editor. The view is shown first and the mapping items are loaded
        /// afterwards on a thread-pool task, only when the list is still empty.
        /// </summary>
        private void DisplayUserMappingView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                UserMappingView view = new UserMappingView();
                view.LoadStyle();
                view.DataContext = null;
                if (mainWindow._mainViewModel.UserMappingVM == null)
                {
                    mainWindow._mainViewModel.UserMappingVM = new UserMappingViewModel();
                }

                // The back-reference to the main view model is set on every visit, not only when
                // the view model is created.
                mainWindow._mainViewModel.UserMappingVM._mainViewModel = mainWindow._mainViewModel;
                view.DataContext = mainWindow._mainViewModel.UserMappingVM;

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
                // The emptiness check and Load run on the task, so this method returns before
                // loading ends. Errors thrown there are not caught by the catch below.
                Task.Run(() =>
                {
                    if (mainWindow._mainViewModel.UserMappingVM.UserMappingItems.Count == 0)
                    {
                        mainWindow._mainViewModel.UserMappingVM.Load();
                    }
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_UserMappingView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the domain mapping editor. The shared view model is created once, given the
        /// project's DomainMappingFile on every visit, and enumerates domains in the background
        /// while its list is empty.
        /// </summary>
        private void DisplayDomainMappingView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                DomainMappingView view = new DomainMappingView();
                MainViewModel mainViewModel = mainWindow._mainViewModel;

                if (mainViewModel.DomainMappingVM == null)
                {
                    mainViewModel.DomainMappingVM = new DockitControls.ViewModel.DomainMappingViewModel();
                }

                DockitControls.ViewModel.DomainMappingViewModel domainMappingViewModel = mainViewModel.DomainMappingVM;
                domainMappingViewModel.DomainMappingFile = mainViewModel._settings.DomainMappingFile;
                view.DataContext = null;
                view.DataContext = domainMappingViewModel;
                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
                // The view model is captured into a local so the background task works on the same
                // instance the view is bound to, even if the main view model's property is
                // replaced later.
                Task.Run(() =>
                {
                    if (domainMappingViewModel.DomainMappingItems.Count == 0)
                    {
                        domainMappingViewModel.ClearAndEnumurateDomains();
                    }
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.DomainMappingViewModel_DomainMappingView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the threshold configuration editor, the ProjectConfiguration view, around a
        /// ThresholdSettingsViewModel that is created from project settings once and reused
        /// afterwards.
        /// </summary>
        private void DisplayPerformTunerView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                ProjectConfiguration view = new ProjectConfiguration();
                view.DataContext = null;
                if (mainWindow._mainViewModel.ThresholdSettingsViewModel != null)
                {
                    view.DataContext = mainWindow._mainViewModel.ThresholdSettingsViewModel;
                }
                else
                {
                    view.DataContext = mainWindow._mainViewModel.ThresholdSettingsViewModel = new ThresholdSettingsViewModel(mainWindow._mainViewModel._settings);
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_PerformTunerView_Error, DockITStrings.SettingsView_Error_Title, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the job scheduler editor and sets its scheduled checkbox from the main view
        /// model's state.
        /// </summary>
        private void DisplayScheduleView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                JobScheduleView view = new JobScheduleView();

                // The view model is created on the first visit and kept for later ones.
                if (mainWindow._mainViewModel.ScheduleViewModel == null)
                {
                    mainWindow._mainViewModel.ScheduleViewModel = new JobScheduleViewModel();
                }
                view.DataContext = mainWindow._mainViewModel.ScheduleViewModel;
                ScheduleTaskSettings _scheduleTask = new ScheduleTaskSettings();
                // The view is enabled explicitly before the checkbox is set.
                view.IsEnabled = true;
                // The box is checked only when the project is marked scheduled, a scheduled task
                // exists under the project's Name, and no ScheduleTaskSetting is pending. In every
                // other case it starts unchecked.
                if (mainWindow._mainViewModel.IsScheduled)
                {
                    if (_scheduleTask.IsTaskExists(mainWindow._mainViewModel._settings.Name)
                        && mainWindow._mainViewModel.ScheduleTaskSetting == null)
                    {
                        view.chkScheduled.IsChecked = true;
                    }
                    else
                    {
                        view.chkScheduled.IsChecked = false;
                    }
                }
                else
                {
                    view.chkScheduled.IsChecked = false;
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                // Once this view is the first child of detailGrid, LoadScheduleSettings will
                // inspect it on every later navigation attempt.
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockITStrings.SettingsView_ScheduleView_Error, DockITStrings.SettingsView_Error_Title, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the elements list editor. On the first visit the view model is created from
        /// settings and loaded; on later visits BindSettings is applied and its result replaces the
        /// stored view model.
        /// </summary>
        private void DisplaySPElementsView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                SPElementsListView view = new SPElementsListView();
                if (mainWindow._mainViewModel.SPElementsVM == null)
                {
                    mainWindow._mainViewModel.SPElementsVM = new SPElementsListViewModel(mainWindow._mainViewModel._settings);
                    view.DataContext = mainWindow._mainViewModel.SPElementsVM;
                    // Load runs after DataContext is set, so the view is already bound to the view
                    // model that Load fills.
                    mainWindow._mainViewModel.SPElementsVM.Load();
                }
                else
                {
                    SPElementsListViewModel viewmodel = new SPElementsListViewModel();                    
                    mainWindow._mainViewModel.SPElementsVM = (mainWindow._mainViewModel.SPElementsVM).BindSettings(mainWindow._mainViewModel.SPElementsVM);
                    view.DataContext = mainWindow._mainViewModel.SPElementsVM;
                }

                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockITStrings.SettingsView_ScheduleView_Error, DockITStrings.SettingsView_Error_Title, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the filter condition editor. It then sets the file and folder "any"/"all" radio
        /// buttons from the project's saved filter cases.
        /// </summary>
        private void DisplayFilterConditionView()
        {
            try
            {
                MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
                FilterConditionView view = new FilterConditionView();
                view.DataContext = null;
                view.columnMapping.Tag = string.Empty;
                if (mainWindow._mainViewModel.FilterCondtionVM != null)
                {
                    view.DataContext = mainWindow._mainViewModel.FilterCondtionVM;
                    mainWindow._mainViewModel.FilterCondtionVM._projectSettings = mainWindow._mainViewModel._settings;
                    // ToList takes snapshots of the current file and folder filters, and those
                    // copies are handed to UpdateEditValues.
                    List<Model.FilterConditionModel> filterConditionsFile = mainWindow._mainViewModel.FilterCondtionVM.MappingFileColumns.ToList<Model.FilterConditionModel>();
                    List<Model.FilterConditionModel> filterConditionsFolder = mainWindow._mainViewModel.FilterCondtionVM.FilterFolderColumns.ToList<Model.FilterConditionModel>();
                    // Existing filters are kept only when both the file list and the folder list
                    // have entries. If either is empty, both are cleared and reloaded, so entries
                    // on the other side are rebuilt too.
                    if (filterConditionsFile.Count > 0 && filterConditionsFolder.Count > 0)
                    {
                        mainWindow._mainViewModel.FilterCondtionVM.UpdateEditValues(filterConditionsFile, filterConditionsFolder);
                    }
                    else
                    {
                        mainWindow._mainViewModel.FilterCondtionVM.MappingFileColumns.Clear();
                        mainWindow._mainViewModel.FilterCondtionVM.FilterFolderColumns.Clear();
                        mainWindow._mainViewModel.FilterCondtionVM.ReLoadFileFilters();
                        mainWindow._mainViewModel.FilterCondtionVM.ReLoadFolderFilters();
                    }
                }
                else
                {
                    // A newly created view model is cleared and reloaded the same way as the
                    // branch above, so the first visit always starts from freshly loaded filters.
                    view.DataContext = mainWindow._mainViewModel.FilterCondtionVM = new FilterConditionViewModel(mainWindow._mainViewModel._settings);
                    mainWindow._mainViewModel.FilterCondtionVM._projectSettings = mainWindow._mainViewModel._settings;
                    mainWindow._mainViewModel.FilterCondtionVM.MappingFileColumns.Clear();
                    mainWindow._mainViewModel.FilterCondtionVM.FilterFolderColumns.Clear(); 
                    mainWindow._mainViewModel.FilterCondtionVM.ReLoadFileFilters();
                    mainWindow._mainViewModel.FilterCondtionVM.ReLoadFolderFilters();
                }
                // Both radios are unchecked first, so exactly one ends checked: IsSatisfied true
                // selects "satisfy any one", false selects "satisfy all". A null FileFilterCase
                // leaves the radios as the view defines them.
                if (mainWindow._mainViewModel._settings.FileFilterCase != null)
                {
                    view.SatisfyAnyoneRadio.IsChecked = false;
                    view.SatisfyAllRadio.IsChecked = false;
                    if (mainWindow._mainViewModel._settings.FileFilterCase.IsSatisfied)
                    {
                        view.SatisfyAnyoneRadio.IsChecked = true;
                    }
                    else
                    {
                        view.SatisfyAllRadio.IsChecked = true;
                    }

                    // The filter condition case is applied only for the filter type currently
                    // selected in the combo box: index 0 for file filters here, index 1 for folder
                    // filters below. The radios for the other type are still set.
                    if (view.filterTypesCombo.SelectedIndex == 0)
                    {
                        view.ChangeFilterConditionCase(view.SatisfyAnyoneRadio.IsChecked.Value);
                    }
                }

                if (mainWindow._mainViewModel._settings.FolderFilterCase != null)
                {
                    view.SatisfyAnyoneRadioFolder.IsChecked = false;
                    view.SatisfyAllRadioFolder.IsChecked = false;
                    if (mainWindow._mainViewModel._settings.FolderFilterCase.IsSatisfied)
                    {
                        view.SatisfyAnyoneRadioFolder.IsChecked = true;
                    }
                    else
                    {
                        view.SatisfyAllRadioFolder.IsChecked = true;
                    }

                    if (view.filterTypesCombo.SelectedIndex == 1)
                    {
                        view.ChangeFilterConditionCase(view.SatisfyAnyoneRadioFolder.IsChecked.Value);
                    }
                }
                SettingsDetailGrid.Visibility = System.Windows.Visibility.Visible;
                if (detailGrid.Children.Count > 0)
                {
                    detailGrid.Children.Clear();
                }
                detailGrid.Children.Insert(0, view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockITStrings.SettingsView_Error_Title, DockITStrings.SettingsView_ColumnMappingView_Error, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Sizes the category card list to the grid while the card layout is active, which is when
        /// the breadcrumb button is collapsed. While a detail editor is open the sizes are left as
        /// they are.
        /// </summary>
        private void ExpandCollapseDetailView()
        {
            try
            {
                if (BreadCrumbToggleButton.Visibility == System.Windows.Visibility.Collapsed)
                {
                    // A grid at least 900 wide gets a list scaled down by 1.2, for example 1200 by
                    // 720 becomes 1000 by 600. A narrower grid, such as 800 by 600, gets the full
                    // 800 by 600.
                    double width = (SettingsGrid.ActualWidth / 1.2);
                    double height = (SettingsGrid.ActualHeight / 1.2);
                    if(SettingsGrid.ActualWidth < 900)
                    {
                        width = SettingsGrid.ActualWidth;
                        height = SettingsGrid.ActualHeight;
                    }
                    SettingsListView.Width = width;
                    SettingsListView.Height = height;
                }
            }
            catch (Exception)
            { }
        }

        #endregion

        #region [Form Control Events]

        /// <summary>
        /// Keeps the card list in step with the grid whenever the grid is resized.
        /// </summary>
        private void SettingsGrid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            ExpandCollapseDetailView();
        }

        /// <summary>
        /// Leaves settings for the previous stage, after the same scheduler check that guards every
        /// other navigation.
        /// </summary>
        private void PreviousButton_Click(object sender, RoutedEventArgs e)
        {
            MainViewModel viewModel = this.DataContext as MainViewModel;
            if (viewModel != null)
            {
                if (!LoadScheduleSettings())
                    return;

                viewModel.DisplayFinalStageView();
            }
        }

        private void NextButton_Click(object sender, RoutedEventArgs e)
        {           
        }

        /// <summary>
        /// Accepts every item, so the collection view never hides a category.
        /// </summary>
        private void listCollection_Filter(object sender, FilterEventArgs e)
        {
            // Show all the items in the collection.
            if (e.Accepted != true)
                e.Accepted = true;

        }

        private void UserInterfaceBehavior_Click(object sender, RoutedEventArgs e)
        {
            ResetView();
        }

        /// <summary>
        /// Returns to the category cards: the detail pane is hidden and emptied, the breadcrumb is
        /// hidden, and the list layout is shown again.
        /// </summary>
        public void ResetView()
        {
            SettingsDetailGrid.Visibility = System.Windows.Visibility.Collapsed;
            if (detailGrid.Children.Count > 0)
            {
                detailGrid.Children.Clear();
            }
            // The breadcrumb must be collapsed before ExpandCollapseDetailView runs, because that
            // method only resizes the list while the breadcrumb is collapsed.
            BreadCrumbToggleButton.Visibility = System.Windows.Visibility.Collapsed;
            ChangeView(true);
            ExpandCollapseDetailView();
        }

        /// <summary>
        /// Goes back to the explorer after the scheduler check. Nothing happens if the frame does
        /// not hold a MainPage or its main view model is null.
        /// </summary>
        private void AppIcon_Click(object sender, RoutedEventArgs e)
        {
            if (!LoadScheduleSettings())
                return;

            MainPage mainWindow = (Application.Current.MainWindow as MainWindow).mainFrame.Content as MainPage;
            if (mainWindow != null)
            {
                if (mainWindow._mainViewModel != null)
                {
                    mainWindow._mainViewModel.DisplayExplorer();
                }
            }
        }

        private void outerToggleBorder_MouseEnter(object sender, MouseEventArgs e)
        {
            double currentWidth = SettingsDetailListView.ActualWidth;
            if (currentWidth >= 60 || currentWidth <= 100)
                AnimateListViewWidth(225);
            else
                AnimateListViewWidth(65);
        }

        private void outerToggleBorder_MouseLeave(object sender, MouseEventArgs e)
        {
            AnimateListViewWidth(65);
        }

        private void AnimateListViewWidth(double listActualWidth)
        {            
        }

        /// <summary>
        /// Grows the second child of the hovered grid, if it is a Border, to a height of 130 over
        /// 200 ms. A grid with fewer than two children is ignored.
        /// </summary>
        private void gridCheckboxContainer_MouseEnter(object sender, MouseEventArgs e)
        {
            Grid grid = sender as Grid;
            if (grid != null && grid.Children.Count > 1)
            {
                Border toggleButtonContainer = grid.Children[1] as Border;
                if (toggleButtonContainer != null)
                {
                    DoubleAnimation da = new DoubleAnimation();
                    da.To = 130;
                    da.Duration = TimeSpan.FromMilliseconds(200);
                    Storyboard.SetTarget(da, toggleButtonContainer);
                    Storyboard.SetTargetProperty(da, new PropertyPath(FrameworkElement.HeightProperty));

                    Storyboard storyboard = new Storyboard();
                    storyboard.Children.Add(da);
                    storyboard.Begin(toggleButtonContainer);
                }
            }
        }

        /// <summary>
        /// Shrinks the same Border back to height 0 over 150 ms, a little faster than it opened.
        /// </summary>
        private void gridCheckboxContainer_MouseLeave(object sender, MouseEventArgs e)
        {
            Grid grid = sender as Grid;
            if (grid != null && grid.Children.Count > 1)
            {
                Border toggleButtonContainer = grid.Children[1] as Border;
                if (toggleButtonContainer != null)
                {
                    DoubleAnimation da = new DoubleAnimation();
                    da.To = 0;
                    da.Duration = TimeSpan.FromMilliseconds(150);
                    Storyboard.SetTarget(da, toggleButtonContainer);
                    Storyboard.SetTargetProperty(da, new PropertyPath(FrameworkElement.HeightProperty));

                    Storyboard storyboard = new Storyboard();
                    storyboard.Children.Add(da);
                    storyboard.Begin(toggleButtonContainer);
                }
            }
        }

        /// <summary>
        /// Preview events tunnel before the list item gets the click, so marking this one handled
        /// stops the bubbling press that would change the selection.
        /// </summary>
        private void SettingsItem_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        { 
            if (!LoadScheduleSettings())
            {
                e.Handled = true; // to ignore selection chnages if schedule settings are incomplete.
            } 
        }

        /// <summary>
        /// Does the same for presses on the checkbox container, so neither way of clicking can
        /// leave an incomplete scheduler editor.
        /// </summary>
        private void SettingsItem_PreviewMouseLeftButtonDown_GridCheckBoxContainer(object sender, MouseButtonEventArgs e)
        {
            if (!LoadScheduleSettings())
            {
                e.Handled = true; // to ignore selection chnages if schedule settings are incomplete.
            }
        }

        #endregion
    }
}
