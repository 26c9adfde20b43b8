/*
 * Code-behind for the target connection panel, which works on the SPConnectionViewModel held in
 * DataContext. DisplayMigrationView and UserTypeRadioButton_Checked record TypeOfMigration and
 * TypeOfUser on that view model. SaveButton_Click later reads both to fill the job type and user
 * type settings before calling CreateOffice365Explorer. The handlers reach shared state through
 * the application's MainWindow, whose frame is expected to hold a MainPage. Each handler catches
 * any exception and writes it to the active log writer instead of rethrowing.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using DockitMigrator;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Provides interaction logic for the SPConnectionDetailView.xaml
    /// </summary>
    public partial class SPConnectionDetailView : UserControl
    {
        /// <summary>
        /// Initializes an instance of SPConnectionDetailView.
        /// </summary>
        public SPConnectionDetailView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clears the error message at the actual project creation panel.
        /// </summary>
        private void ClearErrorMessages(bool isAzureStorage)
        {
            // Walks from the main window to the MainPage in its frame; if either cast yields null,
            // the dereference that follows lands in the catch below and is only logged.
            try
            {
                MainWindow _mainwindow = Application.Current.MainWindow as MainWindow;
                MainPage _page = _mainwindow.mainFrame.Content as MainPage;
                if (_page._mainViewModel != null)
                {
                    if (_page._mainViewModel.SPConnectionViewModel != null)
                    {
                        // In Azure storage mode the URL message is set to the please-enter-URL
                        // prompt instead of being cleared, while the job, storage-name and
                        // storage-key messages are emptied; otherwise all four are emptied.
                        if (isAzureStorage)
                        {
                            _page._mainViewModel.SPConnectionViewModel._spConnectionViewModel.UrlErrorMsg =
                                Pelvera.DocKIT.UX.Properties.Resources.vmPleaseEnterUrl;

                            _page._mainViewModel.SPConnectionViewModel._jobDetailsViewModel.ErrorMsg =
                                string.Empty;

                            _page._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageNameErrorMsg =
                                string.Empty;

                            _page._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageKeyErrorMsg =
                                string.Empty;
                        }
                        else
                        {
                            _page._mainViewModel.SPConnectionViewModel._jobDetailsViewModel.ErrorMsg =
                                string.Empty;

                            _page._mainViewModel.SPConnectionViewModel._spConnectionViewModel.UrlErrorMsg =
                                string.Empty;

                            _page._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageNameErrorMsg =
                                string.Empty;

                            _page._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageKeyErrorMsg =
                                string.Empty;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnection", "Clear Error Messages at SPConnection View",
                                     ex.Message);
            }
        }

        /// <summary>
        /// URL related events.
        /// </summary>
        /// <param name="sender">Specifies the sender object</param>
        /// <param name="e">specifies selection changed event arguements</param>
        private void OnURLTextChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        /// <summary>
        /// This function displays the sharepoint migration process
        /// </summary>
        public void DisplayMigrationView(MigrationType migrationType)
        {
            try
            {
                // The type is stored and the grid toggled only when DataContext is an
                // SPConnectionViewModel; otherwise the call changes nothing.
                var spConnectionPanelViewModel = DataContext as SPConnectionViewModel;
                if (spConnectionPanelViewModel != null)
                {
                    spConnectionPanelViewModel.TypeOfMigration = migrationType;
                    // Only OneDrive shows the migration tools grid; NULL and SPOnPremises collapse
                    // it, and any other value leaves its visibility as it was.
                    if (migrationType == MigrationType.NULL)
                    {
                        grdMigrationToolsWindow.Visibility = Visibility.Collapsed;
                    }
                    else if (migrationType == MigrationType.OneDrive)
                    {
                        grdMigrationToolsWindow.Visibility = Visibility.Visible;
                    }
                    else if (migrationType == MigrationType.SPOnPremises)
                    {
                        grdMigrationToolsWindow.Visibility = Visibility.Collapsed;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "SPConnectionDetailView", "DisplayMigrationView", ex.Message);
            }
        }

        /// <summary>
        /// This function fires when user slects migration type.
        /// </summary>
        /// <param name="sender">Specifies the sender object.</param>
        /// <param name="e">Specifies the event arguements.</param>
        private void UserTypeRadioButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                RadioButton rb = sender as RadioButton;

                if (rb != null)
                {
                    // The button's Name serves as the tag and is matched case-insensitively; a
                    // button with any other name than rbCurrentUser or rbMultipleUser changes
                    // nothing.
                    string Tag = rb.Name;
                    SPConnectionViewModel _spCon = DataContext as SPConnectionViewModel;
                    if (_spCon != null)
                    {
                        if (string.Equals(Tag, "rbCurrentUser", StringComparison.InvariantCultureIgnoreCase))
                        {
                            // TypeOfUser is read again in SaveButton_Click to choose the job user
                            // type, and the target library path control's label switches to the
                            // matching hint text.
                            _spCon.TypeOfUser = MigrationUserType.CurrentUser;
                            this.SPTargetLibraryPath.lblTargetLibraryPath.Text = Pelvera.DocKIT.UX.Properties.Resources.vmAssumePersonalLibraryPath;
                        }
                        else if (string.Equals(Tag, "rbMultipleUser", StringComparison.InvariantCultureIgnoreCase))
                        {
                            _spCon.TypeOfUser = MigrationUserType.MultipleUsers;
                            this.SPTargetLibraryPath.lblTargetLibraryPath.Text = Pelvera.DocKIT.UX.Properties.Resources.vmAssumeMultipleOneDriveURL;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnectionDetailView", "UserType_Radio_Button_CheckedChanged",
                                     ex.Message);
            }

        }

        /// <summary>
        /// This function fires when button save is clicked.
        /// </summary>
        /// <param name="sender">Specifies the sender object.</param>
        /// <param name="e">Specifies the event arguements.</param>
        private async void SaveButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var mainWindow = Application.Current.MainWindow as MainWindow;
                MainPage mainPage = mainWindow.mainFrame.Content as MainPage;

                SPConnectionViewModel spConnectionViewModel = DataContext as SPConnectionViewModel;
                SPConnectionPanelViewModel _spConnectionPanelViewModel = spConnectionViewModel._spConnectionPanelViewModel;

                // The target error is cleared before validating so a message from an earlier
                // attempt does not linger; on failure the panel's UI is re-enabled and the save
                // stops.
                spConnectionViewModel.TargetErrorMsg = string.Empty;
                if (!spConnectionViewModel.Validate())
                {
                    _spConnectionPanelViewModel.IsUIEnableMode = true;
                    return;
                }
            
                // When the view model already holds a context, the explorer is created at once,
                // and the connection and job settings mapping below are skipped.
                if (spConnectionViewModel._context != null)
                {
                    spConnectionViewModel.CreateOffice365Explorer(null);
                }
                else
                {
                    // Connects through the target library path control, passing this view; a false
                    // result ends the save without creating the explorer.
                    bool result = await SPTargetLibraryPath.ConnectToTargetSharePoint(this);
                    if (result)
                    {
                        // The view model is linked to the main page's view model and to the panel
                        // view model before the second validation, which checks the state after
                        // connecting.
                        spConnectionViewModel._mainViewModel = mainPage._mainViewModel;
                        spConnectionViewModel._spConnectionPanelViewModel = _spConnectionPanelViewModel;
                        if (!spConnectionViewModel.Validate())
                        {
                            _spConnectionPanelViewModel.IsUIEnableMode = true;
                            return;
                        }
                        // NULL becomes an on-premises job for the current user, and OneDrive
                        // becomes a OneDrive job whose user type follows TypeOfUser, so
                        // MultipleUsers gives JobUserType.MultipleUsers. For SPOnPremises neither
                        // branch runs, so the settings keep the values they already held.
                        if (spConnectionViewModel.TypeOfMigration == MigrationType.NULL)
                        {
                            spConnectionViewModel._settings.MigrationJobType = JobType.SPOnPremises;
                            spConnectionViewModel._settings.MigrationJobUserType = JobUserType.CurrentUser;
                        }
                        else if (spConnectionViewModel.TypeOfMigration == MigrationType.OneDrive)
                        {
                            spConnectionViewModel._settings.MigrationJobType = JobType.OneDrive;
                                if (spConnectionViewModel.TypeOfUser == MigrationUserType.CurrentUser)
                                {
                                    spConnectionViewModel._settings.MigrationJobUserType = JobUserType.CurrentUser;
                                }
                                else
                                {
                                    spConnectionViewModel._settings.MigrationJobUserType = JobUserType.MultipleUsers;
                                }
                        }

                        spConnectionViewModel.CreateOffice365Explorer(null);
                    }
                }

                mainPage = null;
                spConnectionViewModel = null;
                _spConnectionPanelViewModel = null;
                
            }
            catch (Exception ex)
            {
                // Exceptions raised after the await also end up here, because an async void
                // handler has no caller to receive them.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnectionDetailView", "Save_Button_Click", ex.Message);
            }
        }
    }
}
