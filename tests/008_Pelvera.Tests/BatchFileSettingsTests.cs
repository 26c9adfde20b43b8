using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The batch file settings show the site, list and folder options saved with the job.
    public class BatchFileSettingsTests : UserDataFolderTest
    {
        private static async Task<BatchFileSettingsViewModel> LoadSaved(ProjectSettings project)
        {
            await project.SaveAsync();
            var viewModel = new BatchFileSettingsViewModel(await ProjectSettings.LoadProjectAsync(project.Name));
            viewModel.Load();
            return viewModel;
        }

        [Fact]
        public async Task AMergedSitesListOptionIsReadBackFromTheSavedJob()
        {
            var project = new ProjectSettings { Name = "Batch" };
            project.SiteMigrationOption.MigrationOption = SiteOption.MergeSite;
            project.SiteMigrationOption.ListMigrationOption = ListMigrationOption.LeaveAsIs;
            project.ListMigrationOption.MigrationOption = ListMigrationOption.DeleteAndCreate;
            project.FolderOptions.CreateTopLevelFolder = false;

            var viewModel = await LoadSaved(project);

            Assert.True(viewModel.MergeSite);
            Assert.True(viewModel.LeaveSite);
            Assert.False(viewModel.RetainSite);
            Assert.False(viewModel.CreateSite);
            Assert.True(viewModel.ReplaceList);
            Assert.True(viewModel.NoToCreateOption);
            Assert.False(viewModel.YesToCreateOption);
        }

        // The list handling under a site is read only when the site is merged.
        [Fact]
        public async Task ACreatedSiteIgnoresTheListHandlingOfAMerge()
        {
            var project = new ProjectSettings { Name = "Created" };
            project.SiteMigrationOption.MigrationOption = SiteOption.CreateAsSubSite;
            project.SiteMigrationOption.ListMigrationOption = ListMigrationOption.MergeSite;
            project.ListMigrationOption.MigrationOption = ListMigrationOption.MergeSite;

            var viewModel = await LoadSaved(project);

            Assert.True(viewModel.CreateSite);
            Assert.False(viewModel.RetainSite);
            Assert.True(viewModel.MergeList);
            Assert.True(viewModel.YesToCreateOption);
        }

        // A job with no site option still shows its folder option.
        [Fact]
        public void AJobWithoutASiteOptionStillShowsItsFolderOption()
        {
            var project = new ProjectSettings { Name = "NoSite", SiteMigrationOption = null };
            project.ListMigrationOption.MigrationOption = ListMigrationOption.AllFolders;

            var viewModel = new BatchFileSettingsViewModel(project);
            viewModel.Load();

            Assert.True(viewModel.YesToCreateOption);
        }

        // The folders the batch file settings pick and the item versions the list settings
        // pick are saved with the job and read back; a folder choice sets none of the site flags.
        [Fact]
        public async Task FolderAndVersionChoicesAreReadBackFromTheSavedJob()
        {
            var project = new ProjectSettings { Name = "Folders", ItemVersionsMigration = ItemMigrationOption.LatestVersion };
            project.SiteMigrationOption.MigrationOption = SiteOption.SelectedFolders;
            project.SiteMigrationOption.ListMigrationOption = ListMigrationOption.CurrentFolder;
            project.ListMigrationOption.MigrationOption = ListMigrationOption.AllFolders;

            var viewModel = await LoadSaved(project);
            var saved = await ProjectSettings.LoadProjectAsync(project.Name);

            Assert.Equal(SiteOption.SelectedFolders, saved.SiteMigrationOption.MigrationOption);
            Assert.Equal(ListMigrationOption.CurrentFolder, saved.SiteMigrationOption.ListMigrationOption);
            Assert.Equal(ListMigrationOption.AllFolders, saved.ListMigrationOption.MigrationOption);
            Assert.Equal(ItemMigrationOption.LatestVersion, saved.ItemVersionsMigration);
            Assert.False(viewModel.CreateSite || viewModel.MergeSite || viewModel.ReplaceSite || viewModel.ReplaceList || viewModel.MergeList);
        }
    }
}
