/*
 * Embeds a user mapping editor (a UserMappingView) in a wizard page and keeps its
 * UserMappingViewModel on the application's MainViewModel so rows persist across visits. On Loaded
 * the page marks the host MovingPage as being on the user mapping step, builds a fresh view and
 * binds it to the shared view model. When that view model has no rows, it starts a background load
 * from the user template named in the task settings and remembers that name. Validate checks the
 * last row. Save writes every row with a source into UserMappingSettings under the remembered name
 * and records that name back into the task settings, so the next load picks up the saved template.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using SPUIManagement.SPUIPage;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX;
using System.Windows.Threading;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.XPlica;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for UserMappingPage.xaml
    /// </summary>
    public partial class UserMappingPage : Page
    {
        #region Private Members

        /// <summary>
        /// Replaced by the constructor argument; the host provides TaskSettings, the dialog overlay
        /// and the SPSave and UserMapping slots.
        /// </summary>
        MovingPage _movingPage = new MovingPage();
        /// <summary>
        /// Filled from TaskSettings.Lookup.UserTemplateName on Loaded. Save falls back to the task
        /// name when this is still empty and then keeps using that name.
        /// </summary>
        private string _templateName = "";
        /// <summary>
        /// Replaced on every Loaded; the public methods act on whichever view this field holds at
        /// call time.
        /// </summary>
        UserMappingView userMappingView = new UserMappingView();

        #endregion

        #region Constructor

        public UserMappingPage(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
        }

        #endregion

        #region Events

        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }
        
        private void btnLoadAs_Click(object sender, RoutedEventArgs e)
        {
            Dialogs.LoadAllTemplatePage loadAllTemplate = new Dialogs.LoadAllTemplatePage();
            // Shows the load-template dialog as an overlay on the host by making DialogBorder
            // visible and putting a new LoadAllTemplatePage into grdBatchViewRightPane.
            this._movingPage.DialogBorder.Visibility = Visibility.Visible;
            this._movingPage.grdBatchViewRightPane.Content = loadAllTemplate;
        }
        private void btnSaveAs_Click(object sender, RoutedEventArgs e)
        {

        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
        }
        private void cmbUserTargetItem_KeyUp(object sender, KeyEventArgs e)
        {
        }
        

        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
        }
        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
        }
        private void Combotb_Click(object sender, RoutedEventArgs e)
        {
        }
        private void Combotb_Click_1(object sender, RoutedEventArgs e)
        {
        }
        private void RefreshButton_Click(object sender, RoutedEventArgs e)
        {
        }
        private void SourceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
        }
        private void targetItemBDR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }
        private void TargetTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
        }
        private void UserMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }
        #endregion

        #region Methods

        public void LoadTemplates()
        {
            userMappingView.LoadTemplates();
        }
        public void Refresh()
        {
            try
            {
                // The view is told to treat the connection as Office 365 only for AzureAD and
                // AzureMigration tasks. When the host or its task settings are missing, the flag
                // stays false. Exceptions from the refresh are swallowed.
                bool o365Connection = false;
                if (_movingPage != null && _movingPage.TaskSettings != null)
                {
                    if (_movingPage.TaskSettings.TaskType == TaskType.AzureAD || _movingPage.TaskSettings.TaskType == TaskType.AzureMigration)
                    {
                        o365Connection = true;
                    }
                }
                userMappingView.Refresh(o365Connection);
            }
            catch (Exception ex)
            {

            }
        }
        public void SaveTemplate()
        {
            userMappingView.SaveTemplate();
        }
                
        public bool Validate()
        {
            bool returnValue = true;                       
            if (this.userMappingView != null)
            {
                var mappingViewModel = this.userMappingView.DataContext as UserMappingViewModel;
                if (mappingViewModel != null && mappingViewModel.UserMappingItems.Count > 0)
                {
                    if ((mappingViewModel.UserMappingItems[mappingViewModel.UserMappingItems.Count - 1].SourceName.Trim().Equals(string.Empty) &&
                        mappingViewModel.UserMappingItems[mappingViewModel.UserMappingItems.Count - 1].TargetName.Trim().Equals(string.Empty)) || (!string.IsNullOrEmpty(mappingViewModel.UserMappingItems[mappingViewModel.UserMappingItems.Count - 1].SourceName.Trim())
                        && !string.IsNullOrEmpty(mappingViewModel.UserMappingItems[mappingViewModel.UserMappingItems.Count - 1].TargetName.Trim())))
                    {
                        mappingViewModel.UserErrorMsgVisibility = Visibility.Collapsed;
                        returnValue = true;
                    }
                    else
                    {
                        SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(Properties.Resources.UserMappingErrorMsg, 2);
                        returnValue = false;
                    }
                    
                }
            }
            else
            {
                // Without a view, the result follows the error text block: Collapsed means valid,
                // and any other visibility means invalid.
                if (this.UserErrTxtBlk.Visibility == System.Windows.Visibility.Collapsed)
                    returnValue = true;
                else
                    returnValue = false;
            }

            return returnValue;
        }

        public void Save()
        {
            if (this.userMappingView.DataContext == null)
                return;

            ObservableCollection<UserMappingModel> sourceItems = (this.userMappingView.DataContext as UserMappingViewModel).UserMappingItems;            
            try
            {
              
                // Example: if no user template was recorded, a task named "Wave1" saves its
                // mapping under the template name "Wave1".
                if (string.IsNullOrEmpty(_templateName))
                {
                    _templateName = _movingPage.TaskSettings.TaskName;
                }
                
                UserMappingSettings userMappingSettings = UserMappingSettings.CreateInstance(_templateName, true, false, false, false);

                // Cleared so the saved list holds exactly the current rows, whatever the new
                // settings instance started with.
                userMappingSettings.PermissionsMapping.UsersList.Clear();
                userMappingSettings.TemplateName = _templateName;

                foreach (UserMappingModel source in sourceItems)
                {
                    // Rows with a blank source are left out; the target is trimmed and saved even
                    // when it is blank.
                    if (!string.IsNullOrEmpty(source.SourceName.Trim()))
                    {
                        Pelvera.DMS.Controls.MappingUsers mappingUser = new Pelvera.DMS.Controls.MappingUsers();
                        mappingUser.Source = source.SourceName.Trim();
                        mappingUser.Destination = source.TargetName.Trim();
                        userMappingSettings.PermissionsMapping.UsersList.Add(mappingUser);
                    }
                }
               
                userMappingSettings.Save(true, false, false);
                // Runs only after Save returns, so the task points at the template only when the
                // write succeeded; on failure the exception text is shown instead.
                _movingPage.TaskSettings.Lookup.UserTemplateName = _templateName;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);

            }

        }
        /// <summary>
        /// Returns true only when the view model exists, has at least one row and SaveAsTemplate
        /// returns without throwing; any exception yields false.
        /// </summary>
        public bool SaveAsTemplate(string templateName)
        {
            bool returnvalue = false;
            try
            {
                var mappingViewModel = userMappingView.DataContext as UserMappingViewModel;

                if (mappingViewModel != null && mappingViewModel.UserMappingItems.Count > 0)
                {
                    mappingViewModel.SaveAsTemplate(templateName);
                    returnvalue = true;
                }
            }
            catch (Exception ex)
            {

            }
            return returnvalue;
        }

        #endregion

        private void UserMappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Set first, so the host records this step even if the window and page lookups
                // below throw.
                _movingPage.SPSave = SavePage.UserMapping;

                var mainWindow = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                var page = mainWindow.Navigation.Content as DMSHome.Pages.Home;
                MainViewModel _mainViewModel = page.MainViewModel;
                _mainViewModel.MovingPage = _movingPage;

                #region New For User Mapping

                userMappingView = new UserMappingView(true);
                userMappingView.LoadStyle();
                userMappingView.DataContext = null;
                // A new view model is created only on the first visit, with O365Visibility
                // collapsed; later visits reuse it and keep its rows.
                if (_mainViewModel.UserMappingVM == null)
                {
                    _mainViewModel.UserMappingVM = new UserMappingViewModel();
                    _mainViewModel.UserMappingVM.O365Visibility = System.Windows.Visibility.Collapsed;
                }
                // The back-reference to MainViewModel is reassigned on every load, including when
                // the view model is reused.
                _mainViewModel.UserMappingVM._mainViewModel = _mainViewModel;
                userMappingView.DataContext = _mainViewModel.UserMappingVM;
                this.MFrame.Content = userMappingView;
                _movingPage.UserMapping = userMappingView;
               

                // Loading runs on a thread-pool thread, so Loaded returns before the rows are
                // filled, and exceptions thrown inside this task are not caught by the handler
                // below. Rows are loaded only when the list is empty, so edits from an earlier
                // visit are not overwritten; the last argument is true only for AzureAD tasks.
                Task.Run(() =>
                {
                    if (_mainViewModel.UserMappingVM.UserMappingItems.Count == 0)
                    {
                        _mainViewModel.UserMappingVM.Load(_movingPage.TaskSettings.Lookup.UserTemplateName, true, false, _movingPage.TaskSettings.TaskType == TaskType.AzureAD);
                    }
                });

                #endregion

               
              
                // Remembered for Save, which writes back under this same name unless it is empty.
                this._templateName = _movingPage.TaskSettings.Lookup.UserTemplateName;
                this.DataContext = _mainViewModel.UserMappingVM;


            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }


        }
    }
}
