using System;
using System.IO;
using System.Linq;
using Pelvera.DMS;
using Xunit;
using ImportTask = Pelvera.Dockit.Importing.Model.TaskSettings;

namespace DockitMigrator.Tests
{
    // A file-share job saved by its wizard is found in the tasks folder the job list
    // scans, read back with its type and description, and the list's delete removes it.
    public class JobListTests : TaskDataFolderTest
    {
        [Fact]
        public void SavedJobIsScannedReadBackAndDeleted()
        {
            ImportTask saved = new ImportTask("Shares A", "Dockit.Import");
            saved.Description = "file share to site";
            saved.Save(false);

            string[] names = Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath).Select(Path.GetFileName).ToArray();
            Assert.Equal(new[] { "Shares A" }, names);
            Assert.True(File.Exists(TaskBase.GetTaskSettingsFile("Shares A")));
            ImportTask read = new ImportTask(names[0], "Dockit.Import");
            Assert.Equal("Dockit.Import", read.TaskType);
            Assert.Equal("file share to site", read.Description);

            Assert.True(new Pelvera.XPlica.TaskManagerBase().DeleteTask("Shares A"));
            Assert.Empty(Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath));
            Assert.False(new Pelvera.XPlica.TaskManagerBase().DeleteTask("Shares A"));
        }
    }
}
