using System;
using System.IO;
using Pelvera.DMS;
using Xunit;

namespace Pelvera.Dockit.Tests
{
    public class CleanupUninstallWizardTests
    {
        // J003-1: Finish removes the chosen items and leaves the uninstaller to the shutdown.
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
    }
}
