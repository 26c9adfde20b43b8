using System;
using System.IO;
using Pelvera.DMS;
using Xunit;

namespace Pelvera.Dockit.Tests
{
    public class CleanupUninstallWizardTests
    {
        // Finish removes the chosen items and leaves the uninstaller to the shutdown.
        [Fact]
        public void FinishRemovesTheChosenItemsAndAsksForTheUninstaller()
        {
            string data = Path.Combine(Path.GetTempPath(), "cleanup-" + Guid.NewGuid().ToString("N"));
            Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = data;
            ProfileManagerBase.ProfilesFilePath = Path.Combine(data, "profiles.xml");
            Directory.CreateDirectory(TaskManager.TasksFolderPath);
            File.WriteAllText(Path.Combine(TaskManager.TasksFolderPath, "Weekly" + Constants.DEFINITION_FILE_EXTENSION), "<Task />");
            Directory.CreateDirectory(TaskManager.TaskHistoryFolderPath);
            ProfileManagerBase.AddProfile("CONTOSO\\migrator", "secret");

            using (CleanupUninstallWizard wizard = new CleanupUninstallWizard())
            {
                wizard.chkStoredProfiles.Checked = true;
                wizard.chkWorkerFiles.Checked = true;
                wizard.chkUninstallProduct.Checked = true;
                wizard.Finish();
            }

            Assert.False(Directory.Exists(TaskManager.TasksFolderPath));
            Assert.False(Directory.Exists(TaskManager.TaskHistoryFolderPath));
            Assert.Empty(ProfileManagerBase.GetProfiles(false));
            Assert.True(My.MyProject.Application.InvokeUninstall);
        }

        // Only the chosen items go: removing schedules drops the schedule of each saved task and
        // no other, and leaves the task files, the profiles and the product in place.
        [Fact]
        public void OnlyTheChosenItemsAreRemoved()
        {
            string data = Path.Combine(Path.GetTempPath(), "cleanup-" + Guid.NewGuid().ToString("N"));
            Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = data;
            ProfileManagerBase.ProfilesFilePath = Path.Combine(data, "profiles.xml");
            Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", Path.Combine(data, "scheduler"));
            Directory.CreateDirectory(TaskManager.TasksFolderPath);
            File.WriteAllText(Path.Combine(TaskManager.TasksFolderPath, "Weekly" + Constants.DEFINITION_FILE_EXTENSION), "<Task />");
            ProfileManagerBase.AddProfile("CONTOSO\\migrator", "secret");
            foreach (string name in new[] { "Weekly", "Other" })
            {
                var schedule = new QuanoVex.ScheduleTaskSettings { ScheduleTaskName = name, UserName = "tester", RunOnlyWhenUserIsLoggedOn = true,
                    Triggers = new System.Collections.Generic.List<QuanoVex.ScheduleTrigger>(), Actions = new System.Collections.Generic.List<QuanoVex.ScheduleTaskAction>() };
                string error = "";
                Assert.True(schedule.SaveSettings(ref error), error);
            }

            using (CleanupUninstallWizard wizard = new CleanupUninstallWizard())
            {
                wizard.chkScheduleTasks.Checked = true;
                wizard.Finish();
            }

            var scheduler = new QuanoVex.ScheduleTaskSettings();
            Assert.False(scheduler.IsTaskExists("Weekly"));
            Assert.True(scheduler.IsTaskExists("Other"));
            Assert.True(File.Exists(Path.Combine(TaskManager.TasksFolderPath, "Weekly" + Constants.DEFINITION_FILE_EXTENSION)));
            Assert.Single(ProfileManagerBase.GetProfiles(false));
            Assert.False(My.MyProject.Application.InvokeUninstall);
        }
    }
}
