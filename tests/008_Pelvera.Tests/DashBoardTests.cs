using System;
using System.IO;
using System.Linq;
using System.Threading;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Xunit;

namespace DockitMigrator.Tests
{
    // A project's settings, saved as the job screens save them, are read back as the
    // dashboard's rows; a folder without settings is no project.
    public class DashBoardTests : UserDataFolderTest
    {
        [Fact]
        public void SavedProjectsAreListedAndTheirSettingsReadBack()
        {
            new ProjectSettings { Name = "Beta", Description = "second", Url = "http://127.0.0.1/sites/b", SiteName = "B", MigrationJobType = JobType.OneDrive }.SaveAsync().Wait();
            new ProjectSettings { Name = "Alpha", Description = "first", Url = "http://127.0.0.1/sites/a", SiteName = "A", MigrationJobType = JobType.SPOnPremises }.SaveAsync().Wait();
            Directory.CreateDirectory(Path.Combine(Product.ProjectsFolderPath, "NoSettings"));

            var rows = SavedProjects.Read(CancellationToken.None);

            Assert.Equal(new[] { "Alpha", "Beta" }, rows.Select(p => p.ProjectName));
            Assert.Equal(new[] { "http://127.0.0.1/sites/a", "http://127.0.0.1/sites/b" }, rows.Select(p => p.TargetURL));
            Assert.Equal(JobType.SPOnPremises, rows[0].JobType);
            Assert.Equal("second", ProjectSettings.LoadProjectAsync(rows[1].ProjectName).Result.Description);
        }

        // A data-validation project's source mode, saved and read back as the
        // dashboard reads it for the planner window, carries the name the window's source page compares.
        [Fact]
        public void ThePlannerWindowGetsEachSourceModeUnderTheNameItCompares()
        {
            var modes = new[] { SPAuthenticationMode.Windows, SPAuthenticationMode.Forms, SPAuthenticationMode.Federated };
            for (int i = 0; i < modes.Length; i++)
            {
                var project = new ProjectSettings { Name = "P" + i, MigrationJobType = JobType.DataValidation };
                project.profileManager.SourceAuthenticationMode = modes[i];
                project.SaveAsync().Wait();
            }

            var names = SavedProjects.Read(CancellationToken.None).Select(job => XmlSerializationManager<ProjectSettings>.DeserializeAsync(
                Path.Combine(job.ProjectFilePath, DashBoarConstants.PROJECTSETTINGS_FILENAME)).Result.profileManager.SourceAuthenticationModeName());

            Assert.Equal(new[] { "Windows", "Forms", "Federated" }, names);
        }
    }
}
