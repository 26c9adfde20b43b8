/*
 * Code-behind for a WPF page that starts a new migration job from the buttons the user clicks.
 * Each click handler sets the private migrationtype field, or lets a setup routine set it. The
 * routine then resets the main page's view model, builds or navigates to the matching connection
 * page, and links the connection, job details and settings view models to one another. It finishes
 * by awaiting the load of recent sites. GetViewToNewJob reads migrationtype to choose its branch,
 * so callers must assign the field before calling it.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using DockitMigrator;
using DockitMigrator.View;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for NewJobSPOView.xaml
    /// </summary>
    public partial class NewJobSPOView : Page
    {
        public bool isOnPremiseJob;               
        /// <summary>
        /// Filled by the non-on-premises branch of GetViewToNewJob and set back to null once the
        /// panel has been navigated to, so outside that method it normally holds null.
        /// </summary>
        public SPConnectionPanel _ucrSPConnectionPanel;

        /// <summary>
        /// Starts as MigrationType.NULL and is changed only by the setup routines below; it is
        /// never reset afterwards, so a later call sees the value left by the previous one unless
        /// it assigns a new one first.
        /// </summary>
        MigrationType migrationtype = MigrationType.NULL;
        
        /// <summary>
        /// Default Constructor
        /// </summary>
        public NewJobSPOView()
        {
            this.InitializeComponent();
            // Each page instance gets its own category view model as its binding source.
            this.DataContext = new NewJobCategoryViewModel();
        }


        /// <summary>
        /// To get Datacontexts
        /// </summary>
        public async void GetViewToNewJob()
        {
            // Any exception in the body is logged rather than thrown. Because the method is async
            // void, this includes exceptions raised after an await, which would otherwise reach
            // the dispatcher.
            try
            {
                // Finds the main page through the main window's frame. If either cast yields null,
                // the following member access throws and lands in the catch below.
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                mainPage._mainViewModel.ClearContents();
                // Awaited before the view model is changed further. Under WPF's dispatcher context
                // the remaining steps resume on the UI thread.
                await FileProperties.DisplayStatusCount(0);     
                mainPage._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
                mainPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
                mainPage._mainViewModel.ProjectLoginState = Pelvera.DocKIT.UX.ViewModel.MainViewModel.ProjectState.BeforeLogin;
                mainPage._mainViewModel.IsNewJob = true;            
                // Setting items are cleared and the settings view is dropped before LoadSettings
                // runs, so settings are reloaded from a cleared state.
                mainPage._mainViewModel.ClearSettingItems();
                mainPage._mainViewModel._settingsView = null;
                mainPage._mainViewModel.LoadSettings();
                Pelvera.DocKIT.UX.ViewModel.ClearSettingsViewModel.ClearProjectSettings();
                mainPage._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
                mainPage._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;

                // Only Office365 and OneDrive set the header here; SPOnPremises sets its own in
                // the branch below, and any other value sets no header in this method.
                if (migrationtype == MigrationType.Office365)
                {
                    // displaying the name of job type
                    mainPage._mainViewModel.JobCategoryText = UILableTexts.SPO_TO_SPO_NEWMIGRATIONHEADER;                    
                }
                else if (migrationtype == MigrationType.OneDrive)
                {
                    // displaying the name of job type
                    mainPage._mainViewModel.JobCategoryText = UILableTexts.SPO_TO_OD_NEWMIGRATIONHEADER;
                }

                if (migrationtype == MigrationType.SPOnPremises)
                {
                    // displaying the name of job type
                    mainPage._mainViewModel.JobCategoryText = UILableTexts.SPO_TO_SPO_OP_NEWMIGRATIONHEADER;                    

                    // The on-premises path reuses the view models already attached to
                    // ConnectionBase and its JobDetailsControl instead of building new ones.
                    ConnectionBase ConnectionbasePage = new ConnectionBase();                    
                    mainPage.ContentFrame.Navigate(ConnectionbasePage);
                    Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel spconnectionViewModel =  ConnectionbasePage.DataContext as Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel;
                    JobDetailsViewModel jobdetailsviewmodel = ConnectionbasePage.JobDetailsControl.DataContext as JobDetailsViewModel;
                    // The connection view model gets the main view model's settings and the job
                    // details view model from the page, so both work on the same instances.
                    spconnectionViewModel._spConnectionViewModel._settings = mainPage._mainViewModel._settings;
                    spconnectionViewModel._spConnectionViewModel._jobDetailsViewModel = jobdetailsviewmodel;                    
                    mainPage._mainViewModel.SPConnectionViewModel = spconnectionViewModel;
                    mainPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = jobdetailsviewmodel;
                    // The migration type is copied into the connection view model so it knows
                    // which kind of job it is handling.
                    mainPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = migrationtype;
                   (ConnectionbasePage.DataContext as Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel)._spConnectionViewModel._mainViewModel = mainPage._mainViewModel;
                   // The on-premises branch navigates first and then loads recent sites; the other
                   // branch loads recent sites before navigating.
                   await mainPage._mainViewModel.LoadRecentSites();
                }
                else
                {
                    // Every other migration type builds the connection panel and its child views
                    // by hand, all bound to this one new panel view model.
                    SPConnectionPanelViewModel spConnectionPanelViewModel = new SPConnectionPanelViewModel();
                    _ucrSPConnectionPanel = new SPConnectionPanel();
                    _ucrSPConnectionPanel.DataContext = null;
                    _ucrSPConnectionPanel.DataContext = spConnectionPanelViewModel;

                    JobDetailsView _jobDetailsViewUS = new JobDetailsView();
                    _jobDetailsViewUS.DataContext = null;
                    _jobDetailsViewUS.txtcurrentmigrationname.Focus();                    
                    // The job details view binds to the job details view model owned by the panel
                    // view model, so edits made in the view reach the panel view model.
                    _jobDetailsViewUS.DataContext = spConnectionPanelViewModel._jobDetailsViewModel;
                    // Clearing the dock first makes sure it holds exactly one job details view
                    // after the Add.
                    if (_ucrSPConnectionPanel.dckJobDetailsArea.Children.Count > 0)
                        _ucrSPConnectionPanel.dckJobDetailsArea.Children.Clear();
                    _ucrSPConnectionPanel.dckJobDetailsArea.Children.Add(_jobDetailsViewUS);
                    
                    // The inner connection view model receives references to the main view model,
                    // the settings, its panel view model, the Azure account view model and the job
                    // details view model, which are the same instances the views bind to.
                    SPConnectionViewModel _spConnectionViewModel = spConnectionPanelViewModel._spConnectionViewModel;
                    _spConnectionViewModel._mainViewModel = mainPage._mainViewModel;
                    _spConnectionViewModel._settings = mainPage._mainViewModel._settings;
                    _spConnectionViewModel._spConnectionPanelViewModel = spConnectionPanelViewModel;
                    _spConnectionViewModel._azureAccountDetailsViewModel = spConnectionPanelViewModel._azureAccountDetailsViewModel;
                    _spConnectionViewModel._jobDetailsViewModel = spConnectionPanelViewModel._jobDetailsViewModel;
                    SPConnectionDetailView scdView = new SPConnectionDetailView();

                    // For Office365 the personal OneDrive area is shown and the OneDrive for
                    // Business view is hidden; OneDrive reverses this. Any other type keeps the
                    // visibilities and header defined in the view itself.
                    if (migrationtype == MigrationType.Office365)
                    {
                        scdView.dckPersonalOnedrive.Visibility = System.Windows.Visibility.Visible;
                        scdView.SPOToOnedriveForBusinessView.Visibility = System.Windows.Visibility.Collapsed;
                        scdView.grpsource.HeaderText.Text = UILableTexts.SOURCESITECOLLECTION;
                    }
                    else if (migrationtype == MigrationType.OneDrive)
                    {
                        scdView.SPOToOnedriveForBusinessView.Visibility = System.Windows.Visibility.Visible;
                        scdView.dckPersonalOnedrive.Visibility = System.Windows.Visibility.Collapsed;
                        scdView.grpsource.HeaderText.Text = UILableTexts.SOURCEONEDRIVEFORBUSINESS;
                    }                    

                    scdView.DataContext = null;
                    scdView.DataContext = _spConnectionViewModel;
                    // Called after DataContext is set, so the view switches its layout for the
                    // migration type while already bound to the connection view model.
                    scdView.DisplayMigrationView(migrationtype);
                    // As with the job details dock, this leaves exactly one detail view in the
                    // panel.
                    if (_ucrSPConnectionPanel.dckSPConnectionDetail.Children.Count > 0)
                        _ucrSPConnectionPanel.dckSPConnectionDetail.Children.Clear();
                    _ucrSPConnectionPanel.dckSPConnectionDetail.Children.Add(scdView);
                    // The panel view model is registered with the main view model before recent
                    // sites load, so the load runs against the new connection state before the
                    // panel is shown.
                    mainPage._mainViewModel.SPConnectionViewModel = spConnectionPanelViewModel;
                    await mainPage._mainViewModel.LoadRecentSites();
                    mainPage.ContentFrame.Navigate(_ucrSPConnectionPanel);

                    // Focus is requested again here, after navigation has placed the job details
                    // view on the page.
                    _jobDetailsViewUS.txtcurrentmigrationname.Focus();
                    // The frame now holds the panel as its content, so these references are no
                    // longer needed here.
                    _ucrSPConnectionPanel = null;
                    _jobDetailsViewUS = null;
                }

                //Focus to migration tab header on click of new migration top ribbon button
                mainPage.MainTabControl.SelectedIndex = 2;
                // The tab header is set together with the tab selection above, so the selected tab
                // shows the new migration label.
                mainPage._mainViewModel.TabHeader = UILableTexts.NEW_MIGRATION_TAB_HEADER;
                mainPage = null;                
            }
            catch (Exception ex)
            {
                // The log entry uses an empty Guid and records only the exception message, not the
                // stack trace.
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, UILableTexts.SHAREPOINT_NEW_JOB_LOG_FEATURE,
                    UILableTexts.NEW_MIGRATION_TAB_HEADER, ex.Message);
            }
        }

        /// <summary>
        /// To get Datacontexts
        /// </summary>
        private async void GetSPOConnectionView()
        {
            // The personal OneDrive setup follows the same reset sequence but has no try/catch, so
            // an exception here propagates out of the async void method to the dispatcher.
            MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
            mainPage._mainViewModel.ClearContents();
            await FileProperties.DisplayStatusCount(0);
            mainPage._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
            mainPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
            mainPage._mainViewModel.ProjectLoginState = Pelvera.DocKIT.UX.ViewModel.MainViewModel.ProjectState.BeforeLogin;
            mainPage._mainViewModel.IsNewJob = true;
            mainPage._mainViewModel.ClearSettingItems();
            mainPage._mainViewModel._settingsView = null;
            // Both job type settings are set to personal OneDrive before LoadSettings runs, so the
            // reload sees the personal OneDrive type.
            mainPage._mainViewModel._settings.MigrationJobType = JobType.PersonalOneDrive;
            mainPage._mainViewModel._settings.ODMigrationJobType = JobType.PersonalOneDrive;
            mainPage._mainViewModel.LoadSettings();
            Pelvera.DocKIT.UX.ViewModel.ClearSettingsViewModel.ClearProjectSettings();
            mainPage._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
            mainPage._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;

            ConnectionBasePersonalSite ConnectionbasePage = new ConnectionBasePersonalSite();
            (ConnectionbasePage.DataContext as SPConnectionPanelViewModel)._spConnectionViewModel._mainViewModel = mainPage._mainViewModel;
            mainPage.ContentFrame.Navigate(ConnectionbasePage);

            Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel spconnectionViewModel = ConnectionbasePage.DataContext as Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel;
            JobDetailsViewModel jobdetailsviewmodel = ConnectionbasePage.JobDetailsControl.DataContext as JobDetailsViewModel;
            // migrationtype is assigned here, after navigation, and is then passed to the
            // connection view model's TypeOfMigration a few lines below.
            migrationtype = MigrationType.PersonalOneDrive;
            spconnectionViewModel._spConnectionViewModel._settings = mainPage._mainViewModel._settings;
            spconnectionViewModel._spConnectionViewModel._jobDetailsViewModel = jobdetailsviewmodel;
            mainPage._mainViewModel.SPConnectionViewModel = spconnectionViewModel;
            mainPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = jobdetailsviewmodel;
            mainPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = migrationtype;                    
            await mainPage._mainViewModel.LoadRecentSites();
        }
        
        /// <summary>
        /// To get Datacontexts
        /// </summary>
        private async void GetSPO365ToSPO365View()
        {
            // Exceptions in this routine are caught and discarded; nothing is logged and the user
            // is not told.
            try
            {
                // Set first so that the TypeOfMigration assignment near the end uses
                // Office365ToOffice365.
                this.migrationtype = MigrationType.Office365ToOffice365;
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                mainPage._mainViewModel.ClearContents();
                await FileProperties.DisplayStatusCount(0);
                mainPage._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
                mainPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
                mainPage._mainViewModel.ProjectLoginState = Pelvera.DocKIT.UX.ViewModel.MainViewModel.ProjectState.BeforeLogin;
                mainPage._mainViewModel.IsNewJob = true;
                mainPage._mainViewModel.ClearSettingItems();
                mainPage._mainViewModel._settingsView = null;

                // Both job type settings are set before LoadSettings so the reload picks up the
                // Office 365 to Office 365 job type.
                mainPage._mainViewModel._settings.MigrationJobType = JobType.Office365ToOffice365;
                mainPage._mainViewModel._settings.ODMigrationJobType = JobType.Office365ToOffice365;

                mainPage._mainViewModel.LoadSettings();
                Pelvera.DocKIT.UX.ViewModel.ClearSettingsViewModel.ClearProjectSettings();
                mainPage._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
                mainPage._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;
                
                // This routine navigates to its own connection page and does not go through
                // GetViewToNewJob, so the header and tab selection done there are not applied
                // here.
                Office365ToOffice365ConnectionBase ConnectionbasePage = new Office365ToOffice365ConnectionBase();
                (ConnectionbasePage.DataContext as Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel)._spConnectionViewModel._mainViewModel = mainPage._mainViewModel;
                mainPage.ContentFrame.Navigate(ConnectionbasePage);

                Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel spconnectionViewModel = ConnectionbasePage.DataContext as Pelvera.DocKIT.UX.ViewModel.SPConnectionPanelViewModel;
                JobDetailsViewModel jobdetailsviewmodel = ConnectionbasePage.JobDetailsControl.DataContext as JobDetailsViewModel;
                // The view model wiring matches the other paths: shared settings, the page's job
                // details view model, and registration with the main view model.
                spconnectionViewModel._spConnectionViewModel._settings = mainPage._mainViewModel._settings;
                spconnectionViewModel._spConnectionViewModel._jobDetailsViewModel = jobdetailsviewmodel;
                mainPage._mainViewModel.SPConnectionViewModel = spconnectionViewModel;

                mainPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = jobdetailsviewmodel;
                mainPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = migrationtype;

                await mainPage._mainViewModel.LoadRecentSites();
                mainPage = null;
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// To Get Datacontexts based on the Buttons selection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ODFBButton_Click(object sender, RoutedEventArgs e)
        {
            // The OneDrive for Business button starts a new job as an Office365 migration, which
            // shows the personal OneDrive area in the detail view.
            GetOffice365View();
        }

        /// <summary>
        /// To get Datacontexts for an Office 365 migration
        /// </summary>
        private void GetOffice365View()
        {
            // Must be assigned before GetViewToNewJob, which reads the field to pick the header
            // and layout.
            migrationtype = MigrationType.Office365;
            // GetViewToNewJob is async void and is not awaited, so this method returns at the
            // first await while the setup continues on the dispatcher.
            GetViewToNewJob();
        }

        private void SPToDockITFiles_Click(object sender, RoutedEventArgs e)
        {
        }
        
        private void SPOPersonalSiteButton_Click(object sender, RoutedEventArgs e)
        {
        }

        private void OnPremise_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// To Get Datacontexts based on the Buttons selection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Office365ToOffice365_Click(object sender, RoutedEventArgs e)
        {
            // Starts the Office 365 to Office 365 setup, which sets its own migration type.
            GetSPO365ToSPO365View();
        }

        /// <summary>
        /// To Get Datacontexts based on the Buttons selection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SPOOPForestFileMigrationButton_Click(object sender, RoutedEventArgs e)
        {
            // Starts the on-premises setup, which sets the migration type to SPOnPremises and then
            // runs the shared new-job routine.
            GetSPOToSPOOPView();
        }

        /// <summary>
        /// To get Datacontexts
        /// </summary>
        private void GetSPOToSPOOPView()
        {
            // Like the other entry points, this assumes the main window's frame currently shows a
            // MainPage; if it does not, the next line throws.
            MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
            this.migrationtype = MigrationType.SPOnPremises;
            mainPage._mainViewModel.ClearContents();
            // Marks the settings as not online-to-online. ClearContents runs here and again inside
            // GetViewToNewJob, and LoadSettings runs only inside GetViewToNewJob, after this flag
            // has been set.
            mainPage._mainViewModel._settings.IsOnlineToOnline = false;

            // With migrationtype set to SPOnPremises, GetViewToNewJob takes its ConnectionBase
            // branch.
            GetViewToNewJob();
        }
    }
}
