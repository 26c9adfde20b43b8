/*
 * Offers buttons that start either a new migration job or a task wizard. The three migration
 * buttons store a MigrationType in a field and call GetViewToNewJob. That method resets the main
 * page's view model, builds the connection panel for the stored type, navigates the main page's
 * source frame to the panel and switches to the task tab. The other buttons pass a fixed task type
 * string and subtype to LoadNewJobView, which picks one of three wizard managers by exact string
 * match and shows it. Both paths catch exceptions and write only the message to the log.
 */
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DMS;
using Pelvera.DocKIT.Core.Logging;
using System.Net.Http;
using SPUIManagement.Wizards.Views;
using Pelvera.Dockit.UIManagement.Wizard;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for NewJobCategoryView.xaml
    /// </summary>
    public partial class NewJobCategoryView : Page
    {
        /// <summary>
        /// Holds the type chosen by the last migration button, and GetViewToNewJob reads it, so
        /// each handler sets it before the call. If the value is still NULL, no JobCategoryText is
        /// set and the Office365/OneDrive else branch runs.
        /// </summary>
        MigrationType _MigrationType = MigrationType.NULL;

        public NewJobCategoryView()
        {
            InitializeComponent();
            // Each page instance gets its own view model, which carries only the responsive layout
            // category.
            this.DataContext = new NewJobCategoryViewModel();

        }
        /// <summary>
        /// Start a new job for the selected migration type
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Office365MigrationButton_Click(object sender, RoutedEventArgs e)
        {


            _MigrationType = MigrationType.Office365;

            GetViewToNewJob();
        }

        private void OneDriveMigrationButton_Click(object sender, RoutedEventArgs e)
        {
            _MigrationType = MigrationType.OneDrive;
            GetViewToNewJob();
        }

        private void OnPremMigrationButton_Click(object sender, RoutedEventArgs e)
        {
            _MigrationType = MigrationType.SPOnPremises;
            GetViewToNewJob();
        }

        /// <summary>
        /// The method is async void so the click handlers can call it without awaiting. The try
        /// block covers every await, so an exception thrown after one resumes still reaches the
        /// catch below rather than leaving the void method.
        /// </summary>
        public async void GetViewToNewJob()
        {
            try
            {
                // Reaches the main page through the application's main window. If either cast
                // yields null, the next member access throws and the catch logs it.
                DockitMigrator.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                MainPage mp = mainWindow.MainFrame.Content as MainPage;
                // Returns the main view model to a fresh state before anything is built: contents
                // cleared, status count zero, connection panel shown instead of the dashboard,
                // login state back to BeforeLogin.
                mp._mainViewModel.ClearContents();
                await FileProperties.DisplayStatusCount(0);
                mp._mainViewModel.SPConnectionVisiblity = Visibility.Visible;
                mp._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
                mp._mainViewModel.ProjectLoginState = MainViewModel.ProjectState.BeforeLogin;
                mp._mainViewModel.IsNewJob = true;
                // Clears setting items and drops the cached settings view before LoadSettings
                // runs, then clears project settings. The new job therefore starts from settings
                // loaded now.
                mp._mainViewModel.ClearSettingItems();
                mp._mainViewModel._settingsView = null;
                mp._mainViewModel.LoadSettings();
                ClearSettingsViewModel.ClearProjectSettings();
                mp._mainViewModel.ElapsedTimeVisible = Visibility.Collapsed;
                mp._mainViewModel.UploadFilesCancelButton = Visibility.Collapsed;
                // Sets the category label here only for Office365 and OneDrive; SPOnPremises sets
                // its own label in the branch below.
                if (_MigrationType == MigrationType.Office365)
                {
                    mp._mainViewModel.JobCategoryText = DocKITUXEnglishResource.OJ365MigrationJobCategoryName;
                }
                else if (_MigrationType == MigrationType.OneDrive)
                {
                    mp._mainViewModel.JobCategoryText = DocKITUXEnglishResource.O365ONEDRIVEJobCategoryName;
                }
                // Only SPOnPremises enters this branch; every other value, NULL included, goes to
                // the else branch.
                if (_MigrationType == MigrationType.SPOnPremises)
                {
                    mp._mainViewModel.JobCategoryText = DocKITUXEnglishResource.SPOnPremisesMigrationJobCategoryName;

                    // Load Connection Panel For On Premise Migration
                    ConnectionBase connectionBase = new ConnectionBase();
                    // Navigates first, then reads the panel and job details view models from the
                    // new ConnectionBase's DataContexts. It gives them the main view model's
                    // settings, so the main view model and the panel share these instances.
                    mp.frmViewSource.Navigate(connectionBase);
                    SPConnectionPanelViewModel connectionPanelViewModel = connectionBase.DataContext as SPConnectionPanelViewModel;
                    JobDetailsViewModel jobDetailsViewModel = connectionBase.jobDetails.DataContext as JobDetailsViewModel;
                    connectionPanelViewModel._spConnectionViewModel._settings = mp._mainViewModel._settings;
                    connectionPanelViewModel._spConnectionViewModel._jobDetailsViewModel = jobDetailsViewModel;
                    mp._mainViewModel.SPConnectionViewModel = connectionPanelViewModel;
                    mp._mainViewModel.SPConnectionViewModel._jobDetailsViewModel = jobDetailsViewModel;

                    // Only this branch stores the type on the connection view model; the else
                    // branch hands it to DisplayMigrationView instead.
                    mp._mainViewModel.SPConnectionViewModel._spConnectionViewModel.TypeOfMigration = _MigrationType;

                    // Load Recent Sites
                    await mp._mainViewModel.LoadRecentSites();
                }
                else
                {
                    // Load Connection Panel For Office 365 and OneDrive
                    SPConnectionPanelViewModel spConnectionPanelViewModel = new SPConnectionPanelViewModel();

                    // The panel and its child views are created in code and wired to one
                    // SPConnectionPanelViewModel. Its job details and Azure account view models
                    // are also handed to its inner connection view model below.
                    SPConnectionPanel spConnectionPanel = new SPConnectionPanel();
                    spConnectionPanel.DataContext = null;
                    spConnectionPanel.DataContext = spConnectionPanelViewModel;

                    JobDetailsView jobDetailsView = new JobDetailsView();
                    jobDetailsView.DataContext = null;
                    jobDetailsView.MsgObj.Focus();
                    jobDetailsView.DataContext = spConnectionPanelViewModel._jobDetailsViewModel;
                    // Clearing before adding leaves the popup host holding exactly one job details
                    // view; the second popup host is handled the same way below.
                    if (spConnectionPanel.ucAzureConnectionPopup.Children.Count > 0)
                    {
                        spConnectionPanel.ucAzureConnectionPopup.Children.Clear();
                    }
                    spConnectionPanel.ucAzureConnectionPopup.Children.Add(jobDetailsView);

                    // These back-references let the inner connection view model reach the main
                    // view model, the shared settings, its owning panel view model and the shared
                    // Azure account and job details view models.
                    spConnectionPanelViewModel._spConnectionViewModel._mainViewModel = mp._mainViewModel;
                    spConnectionPanelViewModel._spConnectionViewModel._settings = mp._mainViewModel._settings;
                    spConnectionPanelViewModel._spConnectionViewModel._spConnectionPanelViewModel = spConnectionPanelViewModel;
                    spConnectionPanelViewModel._spConnectionViewModel._azureAccountDetailsViewModel = spConnectionPanelViewModel._azureAccountDetailsViewModel;
                    spConnectionPanelViewModel._spConnectionViewModel._jobDetailsViewModel = spConnectionPanelViewModel._jobDetailsViewModel;

                    SPConnectionDetailView spConnectionDetailView = new SPConnectionDetailView();
                    // Office365 shows the third-party migration area and hides the tab command
                    // bar, OneDrive does the opposite, and each sets its own source label text.
                    if (_MigrationType == MigrationType.Office365)
                    {
                        spConnectionDetailView.ThirdPartyMigration.Visibility = Visibility.Visible;
                        spConnectionDetailView.DisplayTabCommandBar.Visibility = Visibility.Collapsed;
                        spConnectionDetailView.ucDetails.txtConnectionType.Text = DocKITUXEnglishResource.O365O365MigrateFromTextLabel;
                    }
                    else if (_MigrationType == MigrationType.OneDrive)
                    {
                        spConnectionDetailView.DisplayTabCommandBar.Visibility = Visibility.Visible;
                        spConnectionDetailView.ThirdPartyMigration.Visibility = Visibility.Collapsed;
                        spConnectionDetailView.ucDetails.txtConnectionType.Text = DocKITUXEnglishResource.OneDriveMigrateFromTaskTypeLabel;
                    }

                    spConnectionDetailView.DataContext = null;
                    spConnectionDetailView.DataContext = spConnectionPanelViewModel._spConnectionViewModel;
                    // The detail view binds to the inner connection view model and gets the chosen
                    // type through DisplayMigrationView rather than through a property.
                    spConnectionDetailView.DisplayMigrationView(_MigrationType);
                    if (spConnectionPanel.ucAzureConnectionPopup1.Children.Count > 0)
                    {
                        spConnectionPanel.ucAzureConnectionPopup1.Children.Clear();
                    }
                    spConnectionPanel.ucAzureConnectionPopup1.Children.Add(spConnectionDetailView);

                    // The new panel view model replaces the main view model's previous one before
                    // LoadRecentSites runs.
                    mp._mainViewModel.SPConnectionViewModel = spConnectionPanelViewModel;


                    // Load Recent Sites
                    await mp._mainViewModel.LoadRecentSites();

                    // Unlike the on-premises branch, which navigates first, this branch navigates
                    // only after recent sites have loaded.
                    mp.frmViewSource.Navigate(spConnectionPanel);

                    // Focus is requested a second time, now after the view sits in the panel and
                    // the frame has navigated to it.
                    jobDetailsView.MsgObj.Focus();
                    spConnectionPanel = null;
                    jobDetailsView = null;
                }

                // Both branches end here: the tab at index 2 is selected and its header set to the
                // current task text.
                mp.TabControl.SelectedIndex = 2;
                mp._mainViewModel.TabHeader = DocKITUXEnglishResource.CurrentTask;
                mp = null;

            }
            catch (Exception ex)
            {
                // Only the exception message is logged, with an empty Guid, so the stack trace is
                // not kept.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Consts.NewProjectViewLog, Consts.GetViewToNewJobErrorLogEvent, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Row Click Does Nothing For Now
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            try
            {

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Consts.NewProjectViewLog, Consts.NewProjectViewErrorLogEvent, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// The template and wizard buttons keep no state of their own; each passes a fixed task
        /// type and subtype to LoadNewJobView.
        /// </summary>
        private void ListDataMigrationTemplateButton_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.ListDataMigrationTaskTypeFromTemplate, "");
        }

        private void SPJobDefinitionsWizardButton_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.SPJobDefinitionsJobTypeFromWizard, "");
        }

        private void NewListTaskWizardButton_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.NewListTaskTypeFromTemplate, "");
        }
        /// <summary>
        /// Load New Job View
        /// </summary>
        /// <param name="Tasktype"></param>
        private void LoadNewJobView(string Tasktype, string SubType)
        {
            try
            {
                // Tasktype is compared for exact equality against literals and Consts values in
                // three groups: WizardBase, then the AllList TaskWizardManager, then the XPlica
                // TaskWizardManager. A Tasktype in none of the groups shows nothing and logs
                // nothing.
                if (Tasktype == "com.pelvera.xplica.task.AllList.O365.GenericTemplate"
                    || Tasktype == "com.pelvera.xplica.task.SPOnlineMigration.Wizard"
                    || Tasktype == Consts.NewListTaskTypeFromTemplate)
                {
                    // This wizard takes no subtype, so every call with
                    // Consts.NewListTaskTypeFromTemplate opens it the same way whatever SubType is
                    // passed.
                    IWizard objWizardBase = new Pelvera.Dockit.UIManagement.Wizard.WizardBase();
                    objWizardBase.TaskName = "";
                    objWizardBase.TaskType = Tasktype;
                    objWizardBase.ISNewTask = true;
                    // This wizard's path comes from Product.ProjectsFolderPath; the other two use
                    // TaskManager.CommonUserDataPath.
                    objWizardBase.ApplicationPath = Product.ProjectsFolderPath;
                    objWizardBase.ShowWizard();
                }
                else if (Tasktype == Consts.ListDataMigrationTaskTypeFromTemplate
                    || Tasktype == Consts.SPJobDefinitionsJobTypeFromWizard)
                {
                    Pelvera.Dockit.AllList.IWizardManager obj = new Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardManager();
                    obj.TaskName = String.Empty;
                    obj.TaskType = Tasktype;
                    // Only this wizard receives SubType. SPJobDefinitionsJobTypeFromWizard arrives
                    // with an empty subtype from SPJobDefinitionsWizardButton and with
                    // O365TaskListMigrationWizard from the two export handlers.
                    obj.SubTaskType = SubType;
                    obj.ApplicationPath = Pelvera.DMS.TaskManager.CommonUserDataPath;
                    obj.IsNewTask = true;
                    obj.ShowWizard();
                }
                else if (Tasktype == "com.pelvera.xplica.task.O365.Migration.FromTemplate"
                    || Tasktype == "com.pelvera.xplica.task.SPMigration.ListDataMigration.FromTemplate")
                {
                    Pelvera.XPlica.IWizardManager objTaskWizardManager = new Pelvera.XPlica.UIManagement.Wizards.TaskWizardManager();
                    objTaskWizardManager.TaskName = string.Empty;
                    objTaskWizardManager.TaskType = Tasktype;
                    objTaskWizardManager.ApplicationPath = Pelvera.DMS.TaskManager.CommonUserDataPath;
                    objTaskWizardManager.ISNewTask = true;
                    objTaskWizardManager.ShowWizard();
                }
            }
            catch (Exception ex)
            {
                // Wizard failures are logged under NewJobCategoryViewLog, while GetViewToNewJob
                // failures use NewProjectViewLog.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Consts.NewJobCategoryViewLog, Consts.LoadNewJobViewErrorLogEvent, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// New Migration Task Generic Template Clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NewMigrationTaskGenericTemplateButton_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.NewListTaskTypeFromTemplate, Consts.NewListTaskTypeFromTemplate);
        }

        /// <summary>
        /// New Task Wizard Clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NewTaskWizardButton_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.ListDataMigrationTaskTypeFromTemplate, "");
        }

        private void NewExportTaskWizardButton_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.SPJobDefinitionsJobTypeFromWizard, Consts.O365TaskListMigrationWizard);
        }

        /// <summary>
        /// Mouse Event Does Nothing For Now
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_MouseDown(object sender, MouseEventArgs e)
        {

        }
        /// <summary>
        /// Mouse Event Does Nothing For Now
        /// </summary> 
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_MouseMove(object sender, MouseEventArgs e)
        {

        }

        private void UserControl_MouseWheel(object sender, MouseEventArgs e)
        {

        }

        private void UserControl_PreviewMouseDown(object sender, MouseEventArgs e)
        {

        }

        private void newTaskPopup_Closed(object sender, EventArgs e)
        {
            // Resets StaysOpen along with IsOpen, undoing what MouseEnter set, so the next opening
            // starts from StaysOpen false.
            mmenu.StaysOpen = false;
            mmenu.IsOpen = false;
        }

        private void newTaskButton_Click(object sender, RoutedEventArgs e)
        {
            // The menu only opens here, on the click; MouseEnter has already set StaysOpen to true
            // by then.
            mmenu.IsOpen = true;
        }

        private void newTaskButton_MouseEnter(object sender, EventArgs e)
        {
            // Entering the button marks the menu to stay open; the Closed handler sets this back
            // to false.
            mmenu.StaysOpen = true;
        }

        private void TaskListSPMigration_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.NewListTaskTypeFromTemplate, "");

        }

        private void TaskListO365Migration_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.ListDataMigrationTaskTypeFromTemplate, "");
        }

        private void TaskListO365ExportWizard_Click(object sender, RoutedEventArgs e)
        {
            LoadNewJobView(Consts.SPJobDefinitionsJobTypeFromWizard, Consts.O365TaskListMigrationWizard);
        }
    }

    /// <summary>
    /// New Job Category View Model
    /// </summary>
    public class NewJobCategoryViewModel : ViewModelBase
    {
        /// <summary>
        /// Starts at Large. The setter raises OnPropertyChanged with the name in
        /// Consts.responsiveCategory on every set, even when the value is unchanged.
        /// </summary>
        ResponsiveCategory _responsiveCategory = ResponsiveCategory.Large;
        ResponsiveCategory responsiveCategory
        {
            get
            {
                return _responsiveCategory;
            }
            set
            {
                _responsiveCategory = value;
                OnPropertyChanged(Consts.responsiveCategory);
            }
        }
    }
}
