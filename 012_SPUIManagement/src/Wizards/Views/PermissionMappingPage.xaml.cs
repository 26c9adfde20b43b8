/*
 * Hosts a permission-mapping editor inside a WPF page and exposes load, refresh, validate and save
 * operations to the wizard host passed in as a MovingPage. When the page loads, it takes the
 * shared MainViewModel from the main window's Home page, reuses or creates its
 * PermissionMappingViewModel, and loads a template only when that view model has no rows. It then
 * puts a fresh PermissionMappingView into MFrame and registers it on the host. Save copies rows
 * with a non-blank source into a UserMappingSettings stored under the template name, then records
 * that name on the task lookup.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.XPlica;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for PermissionMappingPage.xaml
    /// </summary>
    public partial class PermissionMappingPage : Page
    {
        #region "Object Variables"

        /// <summary>
        /// Starts as a separate instance but is replaced by the constructor argument, so every host
        /// interaction goes through the caller's MovingPage.
        /// </summary>
        private SPUIManagement.SPUIPage.MovingPage _movingPage = new SPUIManagement.SPUIPage.MovingPage();

        /// <summary>
        /// Initial placeholder view; the Loaded handler replaces it with a
        /// PermissionMappingView(true) bound to the shared view model, so public methods called
        /// before Loaded act on this instance.
        /// </summary>
        PermissionMappingView permissionMapping = new PermissionMappingView();
        /// <summary>
        /// Empty until Loaded copies the lookup's template name; Save falls back to the task name
        /// when it is still empty and keeps that name for later saves.
        /// </summary>
        private string _templateName = "";

        #endregion "Object Variables"

        public PermissionMappingPage(SPUIManagement.SPUIPage.MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
        }
        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void btnConfigurePermission_Click(object sender, RoutedEventArgs e)
        {
        }

        private void btnDonotMigrate_Click(object sender, RoutedEventArgs e)
        {
        }

        private void btnLoadAs_Click(object sender, RoutedEventArgs e)
        {
            // Opens the template picker by showing the host's dialog overlay and placing the
            // picker in its right pane.
            var permissionLoad = new SPUIManagement.Dialogs.LoadAllTemplatePage();
            _movingPage.DialogBorder.Visibility = Visibility.Visible;
            _movingPage.grdBatchViewRightPane.Content = permissionLoad;
        }

        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
        }

        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
        }

        private void CollectionViewSource_Filter1(object sender, FilterEventArgs e)
        {
        }

        private void ComboTargetItemCheckBox_Click(object sender, RoutedEventArgs e)
        {
        }

        private void grdMain_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void btnSaveAs_Click(object sender, RoutedEventArgs e)
        {
        }

        private void btnSourceConnect_Click(object sender, RoutedEventArgs e)
        {
        }


        private void Button_Click(object sender, RoutedEventArgs e)
        {

        }

        private void PermissionMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        private void RefreshButton_Click(object sender, RoutedEventArgs e)
        {

        }




        private void TargetTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        #region Methods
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
            // Delegates to the hosted view with the flags true and false.
            permissionMapping.Refresh(true,false);
        }
        /// <summary>
        /// Returns true when there is no view model or no rows; otherwise it checks only the last
        /// row, which must have both names blank or both filled after trimming.
        /// </summary>
        public bool Validate()
        {
            bool isValid = true;
            if (permissionMapping != null)
            {
                PermissionMappingViewModel vm = permissionMapping.DataContext as PermissionMappingViewModel;
                if(vm != null && vm.PermissionItems.Count > 0)
                {
                    // Example: source " Read " with target "" fails and shows the error, while
                    // "Read"/"Contribute" or ""/"" pass and hide the error message.
                    if ((vm.PermissionItems[vm.PermissionItems.Count - 1].SourcePermissionName.Trim().Equals(string.Empty) && vm.PermissionItems[vm.PermissionItems.Count - 1].TargetPermissionName.Trim().Equals(string.Empty)) 
                        || ( !string.IsNullOrEmpty(vm.PermissionItems[vm.PermissionItems.Count - 1].SourcePermissionName.Trim()) 
                              && !string.IsNullOrEmpty(vm.PermissionItems[vm.PermissionItems.Count - 1].TargetPermissionName.Trim())))
                    {
                        vm.PermissionErrorMsgVisibility = Visibility.Collapsed;
                        isValid = true;
                    }
                    else
                    {
                        SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(Message.Mapping.SelectSiteTask_176, 1);
                        isValid = false;
                    }
                    
                }
             
            }
            else
            {
                // When the field holds no view, validity follows the error text block: the page is
                // valid only while that block is collapsed.
                if (PermissionErrTxtBlk.Visibility == Visibility.Collapsed)
                {
                    isValid = true;
                }
                else
                {
                    isValid = false;
                }
            }
            return isValid;
        }
        /// <summary>
        /// Returns true only when a view model with at least one row is found and its
        /// SaveAsTemplate returns without throwing; any exception yields false.
        /// </summary>
        public bool SaveAsTemplate(string templateName)
        {
            bool isSucceeded = false;
            try
            {
                PermissionMappingViewModel vm = permissionMapping.DataContext as PermissionMappingViewModel;
                if (vm != null && vm.PermissionItems.Count > 0)
                {
                    vm.SaveAsTemplate(templateName);
                    isSucceeded = true;
                }
            }
            catch (Exception)
            {
            }
            return isSucceeded;
        }

        public void Save()
        {
            // Without a bound view model there is nothing to write, so no settings file is touched
            // and the lookup keeps its template name.
            if (permissionMapping.DataContext == null)
            {
                return;
            }
            ObservableCollection<PermissionMappingModel> sourceCollection = (permissionMapping.DataContext as PermissionMappingViewModel).PermissionItems;
            try
            {
                                
                if (string.IsNullOrEmpty(_templateName))
                {
                    // Falls back to the task name, and storing it here makes later saves reuse
                    // that same name.
                    _templateName = _movingPage.TaskSettings.TaskName;
                }

                UserMappingSettings settings = UserMappingSettings.CreateInstance(_templateName, false, false, true, false);
                // Clearing first means the saved list holds exactly the current rows, not entries
                // already present in the settings instance.
                settings.PermissionsMapping.PermissionsList.Clear();
                settings.TemplateName = _templateName;
                foreach (PermissionMappingModel obj in sourceCollection)
                {
                    // Rows with a blank source are dropped; the target is trimmed but kept even
                    // when empty. Example: (" Contribute ", " Edit ") becomes Contribute→Edit,
                    // while ("", "Read") is skipped.
                    if (!string.IsNullOrEmpty(obj.SourcePermissionName.Trim()))
                    {
                        Pelvera.DMS.Controls.MappingPermissions map = new Pelvera.DMS.Controls.MappingPermissions();
                        map.Source = obj.SourcePermissionName.Trim();
                        map.Destination = obj.TargetPermissionName.Trim();
                        settings.PermissionsMapping.PermissionsList.Add(map);
                    }


                }

                settings.Save(false, false, true);
                // Runs only after settings.Save returns, so a failed save leaves the task's
                // template reference unchanged.
                _movingPage.TaskSettings.Lookup.PermissionMappingTemplate = _templateName;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        #endregion

        private void PermissionMappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Tells the host that its save action now targets permission mapping.
                _movingPage.SPSave = SPUIManagement.SPUIPage.SavePage.PermissionMapping;
                // Assumes the main window is DockitMigrator.MainWindow showing the Home page;
                // otherwise the casts yield null, the property access throws, and the catch shows
                // the error and leaves the page without a mapping editor.
                MainViewModel viewModel = ((Application.Current.MainWindow as DockitMigrator.MainWindow).Navigation.Content as DMSHome.Pages.Home).MainViewModel;


                viewModel.MovingPage = _movingPage;
                permissionMapping = new PermissionMappingView(true);
                permissionMapping.DataContext = null;
                Pelvera.DocKIT.Core.Settings.ProjectSettings _settings = viewModel._settings;
                if (viewModel.PermissionMappingVM == null)
                {
                    // A view model created here has its O365 section collapsed; one that already
                    // exists is reused along with its rows.
                    viewModel.PermissionMappingVM = new PermissionMappingViewModel() { O365Visibility = Visibility.Collapsed };
                }

                permissionMapping.DataContext = viewModel.PermissionMappingVM;
                // Refreshed on every load, unlike the settings below, which apply only when the
                // view model is empty.
                viewModel.PermissionMappingVM.MapDependentsToo = _settings.PermissionSettings.MapEquivalentPermissions;

                // Loading only when there are no rows keeps edits held by the shared view model
                // when the user returns to this page.
                if (viewModel.PermissionMappingVM.PermissionItems.Count == 0)
                {
                    viewModel.PermissionMappingVM.MainViewModel = viewModel;
                    viewModel.PermissionMappingVM.MigratePermission = _settings.PermissionSettings.MigratePermissions;
                    viewModel.PermissionMappingVM.Clear();
                    // The last argument is false only for SharePointOnlineToDocKIT tasks.
                    viewModel.PermissionMappingVM.Load(_movingPage.TaskSettings.Lookup.PermissionMappingTemplate, true, false, _movingPage.TaskSettings.TaskType != TaskType.SharePointOnlineToDocKIT);

                }
                MFrame.Content = permissionMapping;
                // Lets the host reach the view that is now active, not the placeholder.
                _movingPage.PermissionMapping = this.permissionMapping;
                // Syncs the name Save will use with the template that was just loaded.
                _templateName = _movingPage.TaskSettings.Lookup.PermissionMappingTemplate;
                // Binds the page itself to the same view model as the hosted view.
                this.DataContext = viewModel.PermissionMappingVM;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        /// <summary>
        /// Sets up the view like the Loaded handler, but fills the view model from XML on a
        /// thread-pool thread, so the frame shows the view before the data arrives.
        /// </summary>
        private void Load()
        {
            try
            {
                MainViewModel viewModel = ((Application.Current.MainWindow as DockitMigrator.MainWindow).Navigation.Content as DMSHome.Pages.Home).MainViewModel;
                permissionMapping = new PermissionMappingView(true);
                viewModel.MovingPage = _movingPage;
              
                if(viewModel.PermissionMappingVM == null)
                {
                    viewModel.PermissionMappingVM = new PermissionMappingViewModel();
                }
                PermissionMappingViewModel vm = viewModel.PermissionMappingVM;
                permissionMapping.DataContext = null;
                permissionMapping.DataContext = vm;               
                MFrame.Content = permissionMapping;
                // The surrounding catch covers only the setup; an exception inside this work stays
                // in the returned task, which is not awaited.
                Task.Run(() =>
                {                    
                    // Clears only an empty view model, then always reloads from XML, so existing
                    // rows are kept before the XML load runs.
                    if (vm.PermissionItems.Count == 0)
                    {
                        vm.Clear();                       
                    }
                    vm.LoadPermissionsFromXML();
                });
            }
            catch (Exception)
            {
            }
        }
    }
}
