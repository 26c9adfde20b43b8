using System.Windows;
using System.Windows.Controls;
using Pelvera.XPlica.Exporting.Model;
using SPUIManagement.Wizards.Views;

using DMSHome.Pages;
namespace SPUIManagement.SPUIPage
{
    /// <summary>
    /// Hosts the SharePoint-to-SharePoint job wizard: the migration settings hub, then the task
    /// name, category and schedule page; Finish saves the job and returns to the job list. Side
    /// dialogs open in the right pane (<see cref="SetContent"/>).
    /// </summary>
    public partial class MovingPage : Page
    {
        readonly ILaunch _launch;
        TaskSettingsPage _taskSettingsPage;

        public SPMigrationSettingsPage _spMigrationSettingsPage;

        /// <summary>The settings page shown last in the hub; only its settings are saved on Next.</summary>
        public SavePage SPSave { get; set; }
        public TaskSettings TaskSettings { get; set; }
        public object ColumnMapping { get; set; }
        public object UserMapping { get; set; }
        public object PermissionMapping { get; set; }
        public object SiteListMapping { get; set; }

        public MovingPage()
        {
            InitializeComponent();
        }

        /// <summary>Opens the wizard for a new job (or the job of that name) of the given type.</summary>
        public MovingPage(ILaunch launch, string jobType, string jobName) : this()
        {
            _launch = launch;
            TaskSettings = TaskSettings.CreateInstance(jobName, jobType);
            _spMigrationSettingsPage = new SPMigrationSettingsPage(this);
            MovingPageFrame.Navigate(_spMigrationSettingsPage);
            btnBack.IsEnabled = false;
            btnFinish.IsEnabled = false;
        }

        /// <summary>Shows a dialog page in the right pane under the given header.</summary>
        public void SetContent(object content, string header)
        {
            txtDialogHeader.Text = header;
            grdBatchViewRightPane.Content = content;
            DialogBorder.Visibility = Visibility.Visible;
        }

        void btnNext_Click(object sender, RoutedEventArgs e)
        {
            if (!_spMigrationSettingsPage.ValidateMigrationSettings()) { return; }
            _spMigrationSettingsPage.SaveMigrationSettings();
            _taskSettingsPage = _taskSettingsPage ?? new TaskSettingsPage(this);
            MovingPageFrame.Navigate(_taskSettingsPage);
            btnNext.IsEnabled = false;
            btnBack.IsEnabled = true;
            btnFinish.IsEnabled = true;
        }

        void btnBack_Click(object sender, RoutedEventArgs e)
        {
            MovingPageFrame.Navigate(_spMigrationSettingsPage);
            btnNext.IsEnabled = true;
            btnBack.IsEnabled = false;
            btnFinish.IsEnabled = false;
        }

        void btnFinish_Click(object sender, RoutedEventArgs e)
        {
            Finish();
        }

        /// <summary>Saves the job from the task page and returns to the job list; the schedule page ends here too.</summary>
        public void Finish()
        {
            if (!_taskSettingsPage.Validate()) { return; }
            _taskSettingsPage.Save();
            _launch?.LoadHome(TaskSettings.TaskName, false);
        }

        void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            _launch?.LoadHome(string.Empty, false);
        }
    }
}
