using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class SettingsTests
    {
        /// <summary>
        /// The list replicator's alert step falls back on an unresolved user's target: a loaded
        /// user mapping tells its mapped users from its unresolved ones.
        /// </summary>
        [Fact]
        public async Task LoadedUserMappingTellsMappedUsersFromUnresolvedOnes()
        {
            var settings = new UserMappingSettings();
            settings.UserMappingItems.Add(new UserMapping { Source = @"contoso\ann", Target = "ann@contoso.com" });
            settings.UnresolvedUsers.Add(new UserMapping { Source = @"contoso\gone", Target = "admin@contoso.com" });
            string file = Path.Combine(Product.HistoriesFolderPath, "UserMapping.pset");
            Directory.CreateDirectory(Product.HistoriesFolderPath);
            await settings.SaveAsync(file);

            var loaded = await UserMappingSettings.LoadAsync(file);
            Assert.True(loaded.UserMappingItems.Single().IsMapped);
            Assert.False(loaded.UnresolvedUsers.Single().IsMapped);
        }

        [Fact]
        public async Task ProjectIsSavedLoadedLockedAndReleased()
        {
            var project = new ProjectSettings { Name = "Alpha", SourceUrl = @"C:\Shares\Alpha" };
            await project.SaveAsync();
            Assert.True(File.Exists(Path.Combine(Product.ProjectsFolderPath, "Alpha", ProjectSettings.PROJECT_FILE_NAME)));

            var loaded = await ProjectSettings.LoadProjectAsync("Alpha");
            Assert.Equal("Alpha", loaded.Name);
            Assert.Equal(@"C:\Shares\Alpha", loaded.SourceUrl);

            var lockFile = Path.Combine(loaded.ProjectFolder, "Project.prfl");
            var other = await ProjectSettings.LoadProjectAsync("Alpha");
            Assert.True(loaded.Lock());
            Assert.False(other.Lock());
            loaded.Release();
            Assert.False(File.Exists(lockFile));
            Assert.True(other.Lock());
            other.Release();

            // The run keeps a copy of the project's settings files in its history.
            File.WriteAllText(loaded.BatchFile, "SourcePath,TargetPath");
            string copy = Path.Combine(Product.HistoriesFolderPath, "Alpha", "Copy");
            await loaded.CopyToAsync(copy);
            Assert.True(File.Exists(Path.Combine(copy, ProjectSettings.PROJECT_FILE_NAME)));
            Assert.True(File.Exists(Path.Combine(copy, ProjectSettings.BATCH_FILE_NAME)));
            Assert.False(File.Exists(Path.Combine(copy, ProjectSettings.USER_MAPPING_FILE_NAME)));
        }

        [Fact]
        public void ProjectWithAnInvalidNameIsNotSaved()
        {
            var project = new ProjectSettings { Name = "Al:pha" };
            // SaveAsync refuses the name before it starts any task.
            var error = Record.Exception(() => { project.SaveAsync(); });
            Assert.IsType<System.ApplicationException>(error);
        }
    }
}
