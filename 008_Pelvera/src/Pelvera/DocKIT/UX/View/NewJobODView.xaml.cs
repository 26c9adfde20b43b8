/*
 * Lets the user start one of several OneDrive migration job setups from a page of choices. Each
 * click handler calls a setup routine that finds the shared MainPage through the application's
 * main window and resets its main view model's contents, settings and visibility flags. The
 * routine then builds or navigates to a connection page and wires that page's connection panel
 * view model, job-details view model, settings and migration type into the main view model, then
 * awaits LoadRecentSites. The migrationType field is the state the routines share, and
 * NewOneDriveJob must set it before GetViewToNewJob reads it to choose a branch.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for NewJobODView.xaml
    /// </summary>
    public partial class NewJobODView : Page
    {
        public bool isOnPremiseJob = false;
        /// <summary>
        /// Set only inside the non-on-premises branch of GetViewToNewJob and reset to null once the
        /// panel is in the frame, so it is non-null only while that method is building the panel,
        /// including across its await of LoadRecentSites.
        /// </summary>
        public SPConnectionPanel _ucrSPConnectionPanel;
        /// <summary>
        /// Starts as NULL. If GetViewToNewJob is called while it is still NULL, that call takes the
        /// generic branch, leaves the job category text unchanged and changes no grid visibility.
        /// </summary>
        private MigrationType migrationType = MigrationType.NULL;

        public NewJobODView()
        {
            InitializeComponent();
            // The page's bindings go to a NewJobCategoryViewModel created here, not to the main
            // view model that the setup routines change.
            this.DataContext = new NewJobCategoryViewModel();
        }
        /// <summary>
        /// Order matters: the type is stored first because GetViewToNewJob reads the field, not a
        /// parameter.
        /// </summary>
        private void NewOneDriveJob()
        {
            migrationType = MigrationType.OneDrive;
            GetViewToNewJob();
        }

        /// <summary>
        /// Sets up a OneDrive-to-OneDrive job on its own page instead of going through
        /// GetViewToNewJob, but resets the main view model with the same steps.
        /// </summary>
        private async void NewOneDriveToOneDriveJob()
        {
            migrationType = MigrationType.PersonalOneDrive;
            MainPage _mPage;
            // The main window's Pages frame must currently hold a MainPage, because the as cast
            // gives null for any other content.
            _mPage = ((DockitMigrator.MainWindow)Application.Current.MainWindow).Pages.Content as MainPage;
            _mPage._mainViewModel.JobCategoryText = LocalizableResource.OneDrive;
            _mPage._mainViewModel.ClearContents();
            // Resets the shown status count to zero before the new job's view is built.
            await FileProperties.DisplayStatusCount(0);

            _mPage._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
            _mPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
            _mPage._mainViewModel.ProjectLoginState = MainViewModel.ProjectState.BeforeLogin;
            _mPage._mainViewModel.IsNewJob = true;
            _mPage._mainViewModel.ClearSettingItems();
            _mPage._mainViewModel._settingsView = null;
            // Both job-type fields are set to ODMigration before LoadSettings runs in the next
            // steps.
            _mPage._mainViewModel._settings.MigrationJobType = Core.Settings.JobType.ODMigration;
            _mPage._mainViewModel._settings.ODMigrationJobType = Core.Settings.JobType.ODMigration;
            _mPage._mainViewModel.LoadSettings();
            ClearSettingsViewModel.ClearProjectSettings();
            _mPage._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
            _mPage._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;
            // The new page's DataContext is expected to be an SPConnectionPanelViewModel, and its
            // inner connection view model gets the main view model before the page is navigated
            // to.
            OneDrivetoOnedrive oneDriveToOneDrive = new OneDrivetoOnedrive();
            (oneDriveToOneDrive.DataContext as SPConnectionPanelViewModel)._spConnectionViewModel._mainViewModel = _mPage._mainViewModel;
            _mPage.MainPageFrame.Navigate(oneDriveToOneDrive);
            SPConnectionPanelViewModel _spConnectionPanelViewModel = oneDriveToOneDrive.DataContext as SPConnectionPanelViewModel;
            // The job-details view model comes from the page's own _jobDetailView, so the
            // connection view model and the main view model share that one instance.
            JobDetailsViewModel _projectViewModel = oneDriveToOneDrive._jobDetailView.DataContext as JobDetailsViewModel;

            migrationType = MigrationType.PersonalOneDrive;
            _spConnectionPanelViewModel._spConnectionViewModel._settings = _mPage._mainViewModel._settings;
            _spConnectionPanelViewModel._spConnectionViewModel._jobDetailsViewModel = _projectViewModel;
            _mPage._mainViewModel.SPConnectionViewModel = _spConnectionPanelViewModel;
            _mPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = _projectViewModel;
            // The connection view model receives PersonalOneDrive as its migration type through
            // the main view model's reference.
            _mPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = migrationType;
            // Recent sites are loaded only after SPConnectionViewModel points at this page's panel
            // view model.
            await _mPage._mainViewModel.LoadRecentSites();
        }

        /// <summary>
        /// Shared setup for a new job, chosen by migrationType: SPOnPremises navigates to a
        /// ready-made ConnectionBase page, and any other value builds an SPConnectionPanel in code
        /// from a job-details view and a connection-details view. The whole body is in a try/catch
        /// that logs the exception message.
        /// </summary>
        public async void GetViewToNewJob()
        {
            try
            {
                MainPage _mPage;
                _mPage = ((DockitMigrator.MainWindow)Application.Current.MainWindow).Pages.Content as MainPage;
                _mPage._mainViewModel.ClearContents();
                await FileProperties.DisplayStatusCount(0);
                _mPage._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
                _mPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
                _mPage._mainViewModel.ProjectLoginState = MainViewModel.ProjectState.BeforeLogin;
                _mPage._mainViewModel.IsNewJob = true;
                _mPage._mainViewModel.ClearSettingItems();
                _mPage._mainViewModel._settingsView = null;
                _mPage._mainViewModel.LoadSettings();
                ClearSettingsViewModel.ClearProjectSettings();
                _mPage._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
                _mPage._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;
                if (migrationType == MigrationType.PersonalOneDrive)
                    _mPage._mainViewModel.JobCategoryText = LocalizableResource.SharePointOnPremises;
                else if (migrationType == MigrationType.OneDrive)
                    _mPage._mainViewModel.JobCategoryText = LocalizableResource.OneDrive;
                // For SPOnPremises the category text is set here, because the checks above cover
                // only the two OneDrive types.
                if (migrationType == MigrationType.SPOnPremises)
                {
                    _mPage._mainViewModel.JobCategoryText = LocalizableResource.OnPremises;
                    ConnectionBase connectionBase1 = new ConnectionBase();
                    _mPage.MainPageFrame.Navigate(connectionBase1);

                    SPConnectionPanelViewModel _spConnectionPanelViewModel;
                    JobDetailsViewModel _projectViewModel;
                    _spConnectionPanelViewModel = connectionBase1.DataContext as SPConnectionPanelViewModel;
                    // The job-details view model is taken from the page's _jobDetailsPanel, so the
                    // panel and the main view model hold the same instance.
                    _projectViewModel = connectionBase1._jobDetailsPanel.DataContext as JobDetailsViewModel;
                    _spConnectionPanelViewModel._spConnectionViewModel._settings = _mPage._mainViewModel._settings;
                    _spConnectionPanelViewModel._spConnectionViewModel._jobDetailsViewModel = _projectViewModel;
                    _mPage._mainViewModel.SPConnectionViewModel = _spConnectionPanelViewModel;
                    _mPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = _projectViewModel;
                    _mPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = migrationType;
                    (connectionBase1.DataContext as SPConnectionPanelViewModel)._spConnectionViewModel._mainViewModel = _mPage._mainViewModel;
                    await _mPage._mainViewModel.LoadRecentSites();
                }
                else
                {

                    // The generic branch creates a fresh panel view model and takes its
                    // job-details and Azure account view models from it.
                    SPConnectionPanelViewModel _spConnectionPanelViewModel = new SPConnectionPanelViewModel();
                    _ucrSPConnectionPanel = new SPConnectionPanel();
                    _ucrSPConnectionPanel.DataContext = null;
                    _ucrSPConnectionPanel.DataContext = _spConnectionPanelViewModel;

                    JobDetailsView usrJobDetails = new JobDetailsView();
                    usrJobDetails.DataContext = null;
                    usrJobDetails._txtProjectName.Focus();
                    usrJobDetails.DataContext = _spConnectionPanelViewModel._jobDetailsViewModel;

                    // The panel's host containers are cleared before each Add, so each ends up
                    // holding only the view created here.
                    if (_ucrSPConnectionPanel._jobDetails.Children.Count > 0)
                    {
                        _ucrSPConnectionPanel._jobDetails.Children.Clear();
                    }
                    _ucrSPConnectionPanel._jobDetails.Children.Add(usrJobDetails);
                    // Links the inner connection view model back to its panel view model and to
                    // the panel's sibling view models, and gives it the shared main view model and
                    // settings.
                    _spConnectionPanelViewModel._spConnectionViewModel._mainViewModel = _mPage._mainViewModel;
                    _spConnectionPanelViewModel._spConnectionViewModel._settings = _mPage._mainViewModel._settings;
                    _spConnectionPanelViewModel._spConnectionViewModel._spConnectionPanelViewModel = _spConnectionPanelViewModel;
                    _spConnectionPanelViewModel._spConnectionViewModel._azureAccountDetailsViewModel = _spConnectionPanelViewModel._azureAccountDetailsViewModel;
                    _spConnectionPanelViewModel._spConnectionViewModel._jobDetailsViewModel = _spConnectionPanelViewModel._jobDetailsViewModel;
                    var spConnectionDetailsView = new SPConnectionDetailView();
                    // PersonalOneDrive shows the personal grid and OneDrive shows the OneDrive
                    // grid, each with its own header text; any other type keeps the grid
                    // visibility set in the view's markup.
                    if (migrationType == MigrationType.PersonalOneDrive)
                    {
                        spConnectionDetailsView._grdPersonalOneDriveConnections.Visibility = Visibility.Visible;
                        spConnectionDetailsView._grdOneDriveConnections.Visibility = Visibility.Collapsed;
                        spConnectionDetailsView._spConnectionPanel._txtconnectPanelheader.Text = LocalizableResource.OneDriveLogintoEnterSourcedetails;

                    }
                    else if (migrationType == MigrationType.OneDrive)
                    {
                        spConnectionDetailsView._grdOneDriveConnections.Visibility = Visibility.Visible;
                        spConnectionDetailsView._grdPersonalOneDriveConnections.Visibility = Visibility.Collapsed;
                        spConnectionDetailsView._spConnectionPanel._txtconnectPanelheader.Text = LocalizableResource.OneDriveConnect;
                    }
                    spConnectionDetailsView.DataContext = null;
                    spConnectionDetailsView.DataContext = _spConnectionPanelViewModel._spConnectionViewModel;
                    // Called after the DataContext is assigned, with the same migration type that
                    // chose the grid above.
                    spConnectionDetailsView.DisplayMigrationView(migrationType);

                    if (_ucrSPConnectionPanel._connectPanel.Children.Count > 0)
                    {
                        _ucrSPConnectionPanel._connectPanel.Children.Clear();
                    }
                    _ucrSPConnectionPanel._connectPanel.Children.Add(spConnectionDetailsView);
                    _mPage._mainViewModel.SPConnectionViewModel = _spConnectionPanelViewModel;
                    // In this branch recent sites are loaded before navigation, so the panel's
                    // lists are filled when it first appears.
                    await _mPage._mainViewModel.LoadRecentSites();
                    _mPage.MainPageFrame.Navigate(_ucrSPConnectionPanel);
                    // Focus is set again after navigation, when the job-details view is inside the
                    // page shown in the frame.
                    usrJobDetails._txtProjectName.Focus();
                    // The frame keeps the panel after navigation, so clearing the field and the
                    // local drops only this page's references.
                    _ucrSPConnectionPanel = null;
                    usrJobDetails = null;
                }
                // Both branches end by selecting the third tab (index 2) and setting its header to
                // the new-job text.
                _mPage._MainTabControl.SelectedIndex = 2;
                _mPage._mainViewModel.TabHeader = LocalizableResource.AddNewJob;
                _mPage = null;
            }
            catch (Exception ex)
            {
                // The error is logged with an empty Guid and the exception message only, and the
                // user sees no message from this code.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.Category_Unhanled_Error, LocalizableResource.UnhandledError, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Uses the same reset and wiring steps as NewOneDriveToOneDriveJob but with a
        /// ConnectionBasePersonalSite page, and does not set the job category text.
        /// </summary>
        private async void NewPersonalOneDriveJob()
        {
            MainPage _mPage;
            _mPage = ((DockitMigrator.MainWindow)Application.Current.MainWindow).Pages.Content as MainPage;
            _mPage._mainViewModel.ClearContents();
            await FileProperties.DisplayStatusCount(0);
            _mPage._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
            _mPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
            _mPage._mainViewModel.ProjectLoginState = MainViewModel.ProjectState.BeforeLogin;
            _mPage._mainViewModel.IsNewJob = true;
            _mPage._mainViewModel.ClearSettingItems();
            _mPage._mainViewModel._settingsView = null;
            _mPage._mainViewModel._settings.MigrationJobType = Core.Settings.JobType.ODMigration;
            _mPage._mainViewModel._settings.ODMigrationJobType = Core.Settings.JobType.ODMigration;
            _mPage._mainViewModel.LoadSettings();
            ClearSettingsViewModel.ClearProjectSettings();
            _mPage._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
            _mPage._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;
            ConnectionBasePersonalSite connectionBase1 = new ConnectionBasePersonalSite();
            (connectionBase1.DataContext as SPConnectionPanelViewModel)._spConnectionViewModel._mainViewModel = _mPage._mainViewModel;
            _mPage.MainPageFrame.Navigate(connectionBase1);
            SPConnectionPanelViewModel _spConnectionPanelViewModel = connectionBase1.DataContext as SPConnectionPanelViewModel;
            JobDetailsViewModel _projectViewModel = connectionBase1._jobDetailsPanel.DataContext as JobDetailsViewModel;

            migrationType = MigrationType.PersonalOneDrive;
            _spConnectionPanelViewModel._spConnectionViewModel._settings = _mPage._mainViewModel._settings;
            _spConnectionPanelViewModel._spConnectionViewModel._jobDetailsViewModel = _projectViewModel;
            _mPage._mainViewModel.SPConnectionViewModel = _spConnectionPanelViewModel;
            _mPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = _projectViewModel;
            _mPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = migrationType;
            await _mPage._mainViewModel.LoadRecentSites();
        }

        private void OneDrivePopupClose_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// The OneDrive button goes through NewOneDriveJob and the generic branch of
        /// GetViewToNewJob.
        /// </summary>
        private void OneDrive_Click(object sender, RoutedEventArgs e)
        {
            NewOneDriveJob();
        }

        /// <summary>
        /// The OneDrive-to-OneDrive button uses its own setup routine and does not go through
        /// GetViewToNewJob.
        /// </summary>
        private void OneDriveToOneDrive_Click(object sender, RoutedEventArgs e)
        {
            NewOneDriveToOneDriveJob();
        }

        private void OneDriveToOneDrivePopupClose_Click(object sender, RoutedEventArgs e)
        {
        }

        private void PersonalOneDrivePopupClose_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// The personal OneDrive button uses NewPersonalOneDriveJob, which does not go through
        /// GetViewToNewJob either.
        /// </summary>
        private void PersonalOneDrive_Click(object sender, RoutedEventArgs e)
        {
            NewPersonalOneDriveJob();
        }
    }
}
