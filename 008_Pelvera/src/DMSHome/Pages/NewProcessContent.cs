/*
 * A page of buttons that start new tasks. Each click handler passes a task type from AppStrings,
 * plus a sub-task type, to Home.LaunchNewTask. Several buttons share a type: dockit,
 * fileoperational and Siteconversion use the replication type; mail, Log and Listclassification
 * use list classification; fsMigration and Dmrec use the all-list type. Buttons inside the
 * migration popup close it before launching. NewTask holds a separate switch that picks one of
 * three wizard families by task type.
 */
namespace DMSHome.Pages
{
    #region Using Directives

    using System;
    using System.Security;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Forms.Integration;
    using System.Windows.Media.Animation;
    using Microsoft.Win32;
    using DMSHome;
    using Pelvera.DMS;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.UI;
    #endregion

    /// <summary>
    /// Interaction logic for NewProcessContent.xaml
    /// </summary>
    public partial class NewProcessContent : Page
    {
        /// <summary>
        /// Every launching handler calls through this reference, which only the constructor sets.
        /// </summary>
        private Home _home;






        #region Constructor
        public NewProcessContent(Home home)
        {
            InitializeComponent();
            _home = home;
        }
        #endregion


        private void newTask_Click(object sender, RoutedEventArgs e)
        {
        }
   
        private void dockit_Click(object sender, RoutedEventArgs e)
        {
            // The second argument is the sub-task type; every handler here passes an empty string
            // except fsreports.
            _home.LaunchNewTask(AppStrings.ReplicationTaskType, "");
        }

        private void bidAnalyser_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.SharePointMigrationTaskType, "");


        }

        private void fileoperational_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.ReplicationTaskType, "");
        }


        private void mail_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.ListClassificationTaskType, "");
        }

        private void fileConversion_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.SharePointTaskType, "");
        }

        private void Log_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.ListClassificationTaskType, "");
        }
        /// <summary>
        /// Configures the chosen wizard as a new, unnamed task rooted at
        /// TaskManager.CommonUserDataPath and then shows it. A task type matching no case falls
        /// through the switch and does nothing. Any exception is logged with its message only.
        /// </summary>
        private void NewTask(string TaskType, string SubTaskType)
        {
            try
            {

                switch (TaskType)
                {

                    case AppStrings.FileShareTaskType:
                    case AppStrings.SharePointTaskType:
                    case AppStrings.SharePointMigrationTaskType:

                        // The first family, used for the file share, SharePoint and SharePoint
                        // migration types.
                        Pelvera.Dockit.UIManagement.Wizard.IWizard wizard = new Pelvera.Dockit.UIManagement.Wizard.WizardBase();
                        wizard.TaskName = "";
                        wizard.TaskType = TaskType;
                        wizard.ISNewTask = true;
                        wizard.ApplicationPath = TaskManager.CommonUserDataPath;


                        wizard.ShowWizard();


                        break;

                    case AppStrings.ReplicationTaskType:
                    case AppStrings.ListClassificationTaskType:

                        // The second family, used for the replication and list classification
                        // types.
                        Pelvera.XPlica.IWizardManager manager = new Pelvera.XPlica.UIManagement.Wizards.TaskWizardManager();
                        manager.TaskName = string.Empty;
                        manager.TaskType = TaskType;
                        manager.ApplicationPath = TaskManager.CommonUserDataPath;
                        manager.ISNewTask = true;


                        manager.ShowWizard();
                        break;

                    case AppStrings.AllListTaskType:
                    case AppStrings.ReportsTaskType:

                        // The third family, used for the all-list and reports types. It is the
                        // only one that receives SubTaskType; the other cases ignore it.
                        Pelvera.Dockit.AllList.IWizardManager manager1 = new Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardManager();
                        manager1.TaskName = string.Empty;
                        manager1.TaskType = TaskType;
                        manager1.SubTaskType = SubTaskType;
                        manager1.ApplicationPath = TaskManager.CommonUserDataPath;
                        manager1.IsNewTask = true;
                        manager1.ShowWizard();


                        break;


                }
            }
            catch (Exception ex)
            {

                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppStrings.NewTaskLogSource,
                AppStrings.NewTaskLogMethod, ex.Message);

            }
        }

        private void fileShare_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.FileShareTaskType, "");
        }

        private void sharepoint_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.SharePointTaskType, "");
        }

        private void Siteconversion_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.ReplicationTaskType, "");
        }

        private void Listclassification_Click(object sender, RoutedEventArgs e)
        {
            _home.LaunchNewTask(AppStrings.ListClassificationTaskType, "");
        }

        private void spMigration_Click(object sender, RoutedEventArgs e)
        {
            // StaysOpen is set back to false before IsOpen is cleared, so the popup closes before
            // the new task launches.
            migrationPopup.StaysOpen = false;
            migrationPopup.IsOpen = false;
            _home.LaunchNewTask(AppStrings.SharePointMigrationTaskType, "");
        }

        private void fsMigration_Click(object sender, RoutedEventArgs e)
        {
            migrationPopup.StaysOpen = false;
            migrationPopup.IsOpen = false;
            _home.LaunchNewTask(AppStrings.AllListTaskType, "");
        }

        private void migrationPopup_Closed(object sender, EventArgs e)
        {
            // Resets the popup to StaysOpen false after any close, including a close from clicking
            // outside. The next opening then starts from that state until Opened sets it again.
            migrationPopup.StaysOpen = false;
            migrationPopup.IsOpen = false;
        }

        private void migrationPopup_Opened(object sender, EventArgs e)
        {
            // While open, the popup stays open on clicks outside it; only the item handlers close
            // it explicitly.
            migrationPopup.StaysOpen = true;
        }

        private void Dmrec_Click(object sender, RoutedEventArgs e)
        {
            migrationPopup.StaysOpen = false;
            migrationPopup.IsOpen = false;
            _home.LaunchNewTask(AppStrings.AllListTaskType, "");

        }

        private void fsunlockUsers_Click(object sender, RoutedEventArgs e)
        {
        }

        private void fsreports_Click(object sender, RoutedEventArgs e)
        {
            migrationPopup.StaysOpen = false;
            migrationPopup.IsOpen = false;
            // The only launch here that passes a real sub-task type.
            _home.LaunchNewTask(AppStrings.ReportsTaskType,
                                 AppStrings.ReportsSubTaskType);
        }
    }
}
