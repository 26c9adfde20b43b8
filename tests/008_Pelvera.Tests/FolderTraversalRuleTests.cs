using System.Diagnostics;
using System.Threading;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The folder options screen shows a project's saved traversal as exactly one chosen
    // option, and its top-level folder choice as Yes or No.
    public class FolderTraversalRuleTests
    {
        [Theory]
        [InlineData("AllFilesAndFolders", true)]
        [InlineData("FilesOnly", false)]
        [InlineData("TopLevelFilesOnly", false)]
        [InlineData("FoldersOnly", true)]
        [InlineData("None", false)]
        public void TheSavedTraversalIsTheOnlyOptionChosen(string saved, bool topLevelFolder)
        {
            var option = (FolderTraversalOption)System.Enum.Parse(typeof(FolderTraversalOption), saved);
            var settings = new ProjectSettings { Name = "Folders" };
            settings.FolderOptions.TraversalOption = option;
            settings.FolderOptions.CreateTopLevelFolder = topLevelFolder;
            var screen = new FolderTraversalViewModel { _projectSettings = settings };

            screen.BindProjectSettings();

            bool[] chosen = null;
            for (var clock = Stopwatch.StartNew(); clock.ElapsedMilliseconds < 5000; Thread.Sleep(20))
            {
                chosen = new[] { screen.AllFilesAndFolders, screen.FilesOnly, screen.TopLevelFilesOnly, screen.FoldersOnly, screen.None };
                if (chosen[(int)option]) break;
            }
            bool[] expected = new bool[5];
            expected[(int)option] = true;
            Assert.Equal(expected, chosen);
            Assert.Equal(topLevelFolder, screen.CreateTopLevelFolderYes);
            Assert.Equal(!topLevelFolder, screen.CreateTopLevelFolderNo);
        }
    }
}
