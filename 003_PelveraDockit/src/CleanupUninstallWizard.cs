using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Pelvera.Dockit.Wizards;
using Pelvera.DMS;
using Pelvera.Windows.Application;

namespace Pelvera.Dockit
{
    /// <summary>
    /// The cleanup and uninstall wizard: the user picks what to remove and Finish removes it. An
    /// uninstall is left to the application's shutdown, which starts the uninstaller once the
    /// wizard has closed.
    /// </summary>
    internal class CleanupUninstallWizard : Form, IWizardClose
    {
        internal readonly CleanupSettings Settings = new CleanupSettings();
        internal readonly CheckBox chkScheduleTasks = new CheckBox { Text = "Remove the scheduled tasks" };
        internal readonly CheckBox chkStoredProfiles = new CheckBox { Text = "Remove the stored profiles" };
        internal readonly CheckBox chkWorkerFiles = new CheckBox { Text = "Remove the task files and their history" };
        internal readonly CheckBox chkUninstallProduct = new CheckBox { Text = "Uninstall the product" };
        private readonly Button btnFinish = new Button { Text = "&Finish" };
        private readonly Button btnCancel = new Button { Text = "&Cancel", DialogResult = DialogResult.Cancel };

        public CleanupUninstallWizard()
        {
            Text = "Cleanup and Uninstall";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(360, 190);
            int top = 15;
            foreach (CheckBox option in new[] { chkScheduleTasks, chkStoredProfiles, chkWorkerFiles, chkUninstallProduct })
            {
                option.SetBounds(20, top, 320, 24);
                top += 30;
                Controls.Add(option);
            }
            btnFinish.SetBounds(190, 150, 75, 25);
            btnCancel.SetBounds(272, 150, 75, 25);
            btnFinish.Click += (sender, e) => Finish();
            Controls.Add(btnFinish);
            Controls.Add(btnCancel);
            AcceptButton = btnFinish;
            CancelButton = btnCancel;
        }

        public void Finish()
        {
            Settings.CleanupScheduleTasks = chkScheduleTasks.Checked;
            Settings.CleanupStoredProfiles = chkStoredProfiles.Checked;
            Settings.CleanupWorkerFiles = chkWorkerFiles.Checked;
            Settings.UninstallProduct = chkUninstallProduct.Checked;
            Cleanup(Settings);
            My.MyProject.Application.InvokeUninstall = Settings.UninstallProduct;
            Close();
        }

        /// <summary>
        /// Removes what the settings name: the tasks' Windows schedules (each task is a definition
        /// file in the tasks folder, named after it), the stored profiles, then the tasks folder
        /// and the task history.
        /// </summary>
        internal static void Cleanup(CleanupSettings settings)
        {
            if (settings.CleanupScheduleTasks && Directory.Exists(TaskManager.TasksFolderPath))
            {
                QuanoVex.ScheduleTaskSettings scheduler = new QuanoVex.ScheduleTaskSettings();
                foreach (string definition in Directory.GetFiles(TaskManager.TasksFolderPath, "*" + Constants.DEFINITION_FILE_EXTENSION))
                {
                    string taskName = Path.GetFileNameWithoutExtension(definition);
                    // A schedule that cannot be removed (access denied) leaves the rest of the cleanup to run.
                    try
                    {
                        if (scheduler.IsTaskExists(taskName))
                            scheduler.DeleteTask(taskName);
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            if (settings.CleanupStoredProfiles)
            {
                foreach (string profile in ProfileManagerBase.GetProfiles(false))
                    ProfileManagerBase.RemoveProfile(profile);
            }
            if (settings.CleanupWorkerFiles)
            {
                foreach (string folder in new[] { TaskManager.TasksFolderPath, TaskManager.TaskHistoryFolderPath })
                {
                    if (Directory.Exists(folder))
                        Directory.Delete(folder, true);
                }
            }
        }
    }
}
