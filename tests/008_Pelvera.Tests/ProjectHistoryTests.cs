using System;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The project history screen lists a project's runs from the time-stamped folders
    // its runs leave under the histories folder.
    public class ProjectHistoryTests : UserDataFolderTest
    {
        [Fact]
        public void RunsOfAProjectAreReadFromItsTimeStampedFolders()
        {
            string project = Path.Combine(Product.HistoriesFolderPath, "Alpha");
            Directory.CreateDirectory(Path.Combine(project, "20300102_080000", "Logs"));
            File.WriteAllText(Path.Combine(project, "20300102_080000", "Logs", "run.log"), "12345");
            Directory.CreateDirectory(Path.Combine(project, "20300101_070000"));
            Directory.CreateDirectory(Path.Combine(project, "not a run"));

            var runs = ProjectHistoryRun.Read("Alpha");

            Assert.Equal(new[] { new DateTime(2030, 1, 1, 7, 0, 0), new DateTime(2030, 1, 2, 8, 0, 0) }, runs.Select(r => r.StartDate));
            Assert.Equal(new[] { 0, 1 }, runs.Select(r => r.FileCount));
            Assert.Equal(5, runs[1].Size);
            Assert.Empty(ProjectHistoryRun.Read("Beta"));
        }
    }
}
