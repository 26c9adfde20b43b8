using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The file settings of a saved job show which of skip, replace or a renamed copy
    // happens to a file that already exists at the destination.
    public class FileSettingsTests : UserDataFolderTest
    {
        private static async Task<FileSettingsViewModel> LoadSaved(FileOverwriteOption option, string prepend, string append)
        {
            var project = new ProjectSettings { Name = "Files" };
            project.FileSettings.OverwriteOption = option;
            project.FileSettings.PrependText = prepend;
            project.FileSettings.AppendText = append;
            await project.SaveAsync();
            var viewModel = new FileSettingsViewModel(await ProjectSettings.LoadProjectAsync("Files"));
            viewModel.GetFileProperties();
            return viewModel;
        }

        [Fact]
        public async Task ARenamedCopyKeepsItsTrimmedTexts()
        {
            var viewModel = await LoadSaved(FileOverwriteOption.CreateWithDifferentName, " Copy of ", " (old) ");

            Assert.True(viewModel.IsCreateNewFile);
            Assert.False(viewModel.IsSkip || viewModel.IsReplace);
            Assert.Equal("Copy of", viewModel.PrependText);
            Assert.Equal("(old)", viewModel.AppendText);
        }

        // Skipping drops the saved texts, which belong only to a renamed copy.
        [Fact]
        public async Task SkippingShowsNoRenameTexts()
        {
            var viewModel = await LoadSaved(FileOverwriteOption.DoNotOverwrite, "Copy of", "old");

            Assert.True(viewModel.IsSkip);
            Assert.False(viewModel.IsReplace || viewModel.IsCreateNewFile);
            Assert.Equal(string.Empty, viewModel.PrependText);
        }

        // A name holding a character SharePoint refuses is caught before the copy is named.
        [Theory]
        [InlineData("report?.docx", true)]
        [InlineData("report.docx", false)]
        public void InvalidCharactersInANameAreFound(string name, bool invalid)
        {
            Assert.Equal(invalid, new FileSettingsViewModel().DoesContainInvalidCharacters(name));
        }
    }
}
