/*
 * Hosts a DocKIT permission mapping view in the page's frame and keeps its source-to-target
 * permission rows in a view model held by the main window's MainViewModel, so the rows survive
 * leaving and re-entering the page. Page_Loaded connects that shared view model to the hosted view
 * and loads rows from the task's permissions template only while the list is empty. Validate
 * checks the last row. Save writes the rows into a permissions template named by the caller and
 * points the task settings at that template.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for PermissionMapping.xaml
    /// </summary>
    public partial class PermissionMapping : Page
    {
        /// <summary>
        /// Page_Loaded and Save read task settings from this shared wizard state, and Page_Loaded
        /// registers the hosted view on it, so the page must be built with the constructor that
        /// sets it.
        /// </summary>
        FSUIManagement.NavigatePage.NavigationPages _navigationPages;
        public PermissionMapping(FSUIManagement.NavigatePage.NavigationPages navigationPages)
        {
            _navigationPages = navigationPages;
            InitializeComponent();
        }

        private string _templateName = string.Empty;
        /// <summary>
        /// Created once per page instance and reused across loads; Page_Loaded replaces its
        /// DataContext, and the wrapper methods call straight into it.
        /// </summary>
        private Pelvera.DocKIT.UX.View.PermissionMappingView permissionMapping = new Pelvera.DocKIT.UX.View.PermissionMappingView();
        public PermissionMapping()
        {
            InitializeComponent();
        }
        public void LoadTemplates()
        {
            permissionMapping.LoadTemplates();
        }
        public void SaveTemplate()
        {
            permissionMapping.SaveTemplate();
        }

        public void Refresh()
        {
            permissionMapping.Refresh(true, false);
        }

        public bool Validate()
        {
            // Stays false when the view has no PermissionMappingViewModel or the list is empty, so
            // an empty list does not validate.
            bool valid = false;
            if (permissionMapping != null)
            {
                Pelvera.DocKIT.UX.ViewModel.PermissionMappingViewModel mappingVM = permissionMapping.DataContext as Pelvera.DocKIT.UX.ViewModel.PermissionMappingViewModel;
                if (mappingVM != null && mappingVM.PermissionItems.Count > 0)
                {
                    // Only the last row is checked. It passes when source and target are both
                    // blank or both filled; for example, source "Read" with a blank target fails.
                    // Earlier rows are not examined here.
                    if ((mappingVM.PermissionItems[mappingVM.PermissionItems.Count - 1].SourcePermissionName.Trim().Equals(string.Empty) &&
                        mappingVM.PermissionItems[mappingVM.PermissionItems.Count - 1].TargetPermissionName.Trim().Equals(string.Empty))
                        || (!string.IsNullOrEmpty(mappingVM.PermissionItems[mappingVM.PermissionItems.Count - 1].SourcePermissionName.Trim())
                        && !string.IsNullOrEmpty(mappingVM.PermissionItems[mappingVM.PermissionItems.Count - 1].TargetPermissionName.Trim())))
                    {
                        mappingVM.PermissionErrorMsgVisibility = Visibility.Collapsed;
                        valid = true;
                    }
                    else
                    {
                        Pelvera.DocKIT.UX.ViewModel.SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(PermissionErrTxtBlk, 3);
                        valid = false;
                    }
                }
            }
            else if (PermissionErrTxtBlk.Visibility == Visibility.Collapsed)
            {
                valid = true;
            }
            else
            {
                valid = false;
            }
            return valid;
        }
        public void Save(string templateName = "")
        {
            // An empty or omitted name makes Save do nothing, so no template is written and the
            // task settings are left as they were.
            if (!string.IsNullOrEmpty(templateName))
            {
                _templateName = templateName;
                // A null DataContext means Page_Loaded has not attached a view model yet, so there
                // are no rows to save.
                if (permissionMapping.DataContext == null)
                {
                    return;
                }
                System.Collections.ObjectModel.ObservableCollection<Pelvera.DocKIT.UX.Model.PermissionMappingModel> permissionModel = (permissionMapping.DataContext as Pelvera.DocKIT.UX.ViewModel.PermissionMappingViewModel).PermissionItems;
                try
                {
                    if (string.IsNullOrEmpty(_templateName))
                    {
                        _templateName = _navigationPages.TaskSettings.TaskName;
                    }
                    Pelvera.DMS.Controls.PermissionsMappingSettings ConfigurationSettings = Pelvera.DMS.Controls.PermissionsMappingSettings.CreateInstance(_templateName, false, false, false);
                    // Clearing first makes the saved template hold exactly the current rows rather
                    // than adding them to any entries the instance already holds.
                    ConfigurationSettings.PermissionsMapping.PermissionsList.Clear();
                    ConfigurationSettings.TemplateName = _templateName;
                    foreach (Pelvera.DocKIT.UX.Model.PermissionMappingModel model in permissionModel)
                    {
                        // Rows with an empty source name are skipped, so a blank row that Validate
                        // accepts is not saved. Target names are trimmed but may be empty.
                        if (!string.IsNullOrEmpty(model.SourcePermissionName))
                        {
                            Pelvera.DMS.Controls.MappingPermissions mappings = new Pelvera.DMS.Controls.MappingPermissions();
                            mappings.Source = model.SourcePermissionName.Trim();
                            mappings.Destination = model.TargetPermissionName.Trim();
                            ConfigurationSettings.PermissionsMapping.PermissionsList.Add(mappings);

                        }
                    }
                    // Only after a successful save is the task pointed at the template, with fixed
                    // Copy and ApplyToMatchingContentsOnly options that overwrite any earlier
                    // choices.
                    ConfigurationSettings.Save(_templateName, false, false, false);
                    _navigationPages.TaskSettings.PermissionsMappingOptions.PermissionsTemplateName = _templateName;
                    _navigationPages.TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = Pelvera.Dockit.NTFSMappingOptions.Copy;
                    _navigationPages.TaskSettings.PermissionsMappingOptions.BreakInheritanceOptions = Pelvera.Dockit.BreakInheritanceOptions.ApplyToMatchingContentsOnly;
                }
                catch (Exception ex)
                {
                    // If creating or saving the template throws, the message is shown and the task
                    // keeps its previous template name and options.
                    MessageBox.Show(ex.Message);
                }
            }
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Records this page as current, then fetches the MainViewModel from the Home page
                // shown in the main window's Navigation frame; if either is not of the expected
                // type, the resulting exception ends in the message box below.
                _navigationPages.CurrentSettingsPage = FSUIManagement.NavigatePage.SavePage.PermissionMapping;
                Pelvera.DocKIT.UX.ViewModel.MainViewModel mainVM = ((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).Navigation.Content as DMSHome.Pages.Home).MainViewModel;
                mainVM.NavigationPage = _navigationPages;
                // Nulling first makes the later assignment a real change even when the same shared
                // view model is set again, so the view's bindings are re-evaluated.
                permissionMapping.DataContext = null;
                Pelvera.DocKIT.Core.Settings.ProjectSettings settings = mainVM._settings;
                // The view model is created once and kept on mainVM, so rows edited earlier
                // survive navigating away and back.
                if (mainVM.PermissionMappingVM == null)
                {
                    mainVM.PermissionMappingVM = new Pelvera.DocKIT.UX.ViewModel.PermissionMappingViewModel();
                    mainVM.PermissionMappingVM.O365Visibility = Visibility.Collapsed;
                }
                permissionMapping.DataContext = mainVM.PermissionMappingVM;
                mainVM.PermissionMappingVM.MapDependentsToo = mainVM._settings.PermissionSettings.MapEquivalentPermissions;
                // Rows are loaded from the task's current template only when the list is empty; a
                // non-empty list keeps the user's unsaved edits.
                if (mainVM.PermissionMappingVM.PermissionItems.Count == 0)
                {
                    mainVM.PermissionMappingVM.MainViewModel = mainVM;
                    mainVM.PermissionMappingVM.MigratePermission = mainVM._settings.PermissionSettings.MigratePermissions;
                    mainVM.PermissionMappingVM.Clear();
                    mainVM.PermissionMappingVM.Load(_navigationPages.TaskSettings.PermissionsMappingOptions.PermissionsTemplateName, false, false, true);
                }
                MFrame.Content = permissionMapping;
                _navigationPages.PermissionMapping = permissionMapping;
                // Remembers the task's template name when one is set; Save replaces it with the
                // name it is given.
                if (_navigationPages.TaskSettings.m_PermissionsMappingOptions.PermissionsTemplateName != string.Empty)
                {
                    _templateName = _navigationPages.TaskSettings.m_PermissionsMappingOptions.PermissionsTemplateName;
                }
                DataContext = mainVM.PermissionMappingVM;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
    }
}
