using System.Linq;
using Pelvera.Dockit.Importing.Model;
using Xunit;
using ListTaskSettings = Pelvera.Dockit.AllList.Updating.Model.TaskSettings;

namespace FSUIManagement.Tests
{
    public class TaskSettingsTests : DataFolderTest
    {
        const string ImportType = "Import";

        // The task page saves a file-share job under its name; the job list opens it
        // by folder name and reads back its type, description, category and options.
        [Fact]
        public void SavedImportJobIsReadBackByName()
        {
            var job = new TaskSettings("Shares A", ImportType);
            job.Description = "Move the share";
            job.CategoryName = "Red";
            job.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.NewVersion;
            job.FolderOptions.CharacterMapping = "Rules1";
            job.SourceMoveItem.MoveOption = SourceMoveItem.MoveOptions.Backup;
            job.SourceMoveItem.TargetLocation = @"\\server\backup";
            job.PermissionsMappingOptions.UserTemplateName = "Users1";
            job.Save(false);

            var read = new TaskSettings("Shares A", ImportType);

            Assert.Equal(ImportType, read.TaskType);
            Assert.Equal("Move the share", read.Description);
            Assert.Equal("Red", read.CategoryName);
            Assert.Equal(FileOptions.ExistingFileSettingsOptions.NewVersion, read.FileOptions.Option);
            Assert.Equal("Rules1", read.FolderOptions.CharacterMapping);
            Assert.Equal(SourceMoveItem.MoveOptions.Backup, read.SourceMoveItem.MoveOption);
            Assert.Equal(@"\\server\backup", read.SourceMoveItem.TargetLocation);
            Assert.Equal("Users1", read.PermissionsMappingOptions.UserTemplateName);
        }

        // A new job the wizard saves under its mode (the one the job list's
        // "Dockit.Import" opens) is found by the job list's scan of the tasks folder and read back
        // under the job list's type; opened in the wizard again it has its mode.
        [Fact]
        public void WizardJobIsListedUnderTheJobListType()
        {
            var job = new TaskSettings(string.Empty, "NATIVEImportMode");
            job.TaskName = "Shares W";
            job.Description = "from the wizard";
            job.Save(false);

            string name = System.IO.Path.GetFileName(Assert.Single(System.IO.Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath)));
            Assert.True(System.IO.File.Exists(Pelvera.DMS.TaskBase.GetTaskSettingsFile(name)));
            var listed = new TaskSettings(name, "Dockit.Import");

            Assert.Equal("Shares W", name);
            Assert.Equal("Dockit.Import", listed.TaskType);
            Assert.Equal("from the wizard", listed.Description);
            Assert.Equal("NATIVEImportMode", new TaskSettings(name, "NATIVEImportMode").TaskType);
        }

        // A job saved with its schedule registers it with the task scheduler; opening
        // the job again reads the schedule back.
        [Fact]
        public void ScheduledJobIsRegisteredAndReadBack()
        {
            string schedulerFolder = System.IO.Path.Combine(Folder, "Scheduler");
            System.Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", schedulerFolder);
            var job = new TaskSettings("Nightly", ImportType);
            job.ScheduleSettings.EnableSchedule = true;
            job.ScheduleSettings.UserName = "tester";
            job.ScheduleSettings.Password = "secret";
            job.ScheduleSettings.Triggers = new System.Collections.Generic.List<QuanoVex.ScheduleTrigger>
            {
                new QuanoVex.ScheduleTrigger { ScheduleRunType = QuanoVex.ScheduleTaskRunType.RunDaily, EnableSchedule = true, DaysInterval = 1, StartDateTime = new System.DateTime(2030, 1, 1, 22, 0, 0) }
            };
            job.ScheduleSettings.Actions = new System.Collections.Generic.List<QuanoVex.ScheduleTaskAction>
            {
                new QuanoVex.ScheduleTaskAction { ActionType = QuanoVex.ScheduleTaskActionType.ExecAction, ScheduleTaskRunnerAbsolutePath = "/bin/true", ScheduleTaskRunnerArguments = "Nightly" }
            };
            job.IsScheduleTask = true;
            var log = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter();
            log.ErrorLogPath = Folder;
            job.Save(true);

            var read = new TaskSettings("Nightly", ImportType);

            Assert.True(read.IsScheduleTask);
            var trigger = Assert.Single(read.ScheduleSettings.Triggers);
            Assert.Equal(QuanoVex.ScheduleTaskRunType.RunDaily, trigger.ScheduleRunType);
            Assert.Equal(new System.DateTime(2030, 1, 1, 22, 0, 0), trigger.StartDateTime);
        }

        // A job that was never saved opens with its defaults, not another job's values.
        [Fact]
        public void UnsavedJobOpensEmpty()
        {
            new TaskSettings("Saved", ImportType) { Description = "kept" }.Save(false);

            var other = new TaskSettings("Other", ImportType);

            Assert.Equal(string.Empty, other.Description);
            Assert.Equal(SourceMoveItem.MoveOptions.None, other.SourceMoveItem.MoveOption);
        }

        // A list-update job keeps its lookup and metadata options as well as
        // the import options it shares.
        [Fact]
        public void ListJobKeepsLookupAndMetadataOptions()
        {
            var job = ListTaskSettings.CreateInstance("Lists B", "AllListMigration");
            job.Lookup.TemplateName = "Columns1";
            job.Metadata.ReferenceColumn = "Path";
            job.Metadata.ItemAction = Pelvera.Dockit.AllList.Updating.Model.ItemActionOptions.AddVersion;
            job.FileOptions.DoNotImportWithErrors = true;
            job.Save(false);

            var read = ListTaskSettings.CreateInstance("Lists B", "AllListMigration");

            Assert.Equal("Columns1", read.Lookup.TemplateName);
            Assert.Equal("Path", read.Metadata.ReferenceColumn);
            Assert.Equal(Pelvera.Dockit.AllList.Updating.Model.ItemActionOptions.AddVersion, read.Metadata.ItemAction);
            Assert.True(read.FileOptions.DoNotImportWithErrors);
        }

        // The items chosen on the items page are written to the task's content file, which the
        // viewers then read a page at a time; quoted commas stay in one field.
        [Fact]
        public void ItemsToImportAreWrittenAndReadAsPages()
        {
            var job = new TaskSettings("Shares C", ImportType);
            long count = 0;
            job.ItemsToImport.Add(null, @"C:\data\a,b", "Shared Documents", true, "Yes", "HWC", "", ref count, "", "", "", null);
            job.ItemsToImport.Add(null, @"C:\data\c", "Shared Documents/c", true, "No", "CO", "", ref count, "", "", "", null);
            job.ContentFileName = job.TaskSettingsCSVFile;
            job.ItemsToImport.ContentFileName = job.ContentFileName;
            job.ItemsToImport.Save();

            job.ReadAsPage(1, 10);

            Assert.Equal(2, count);
            Assert.Equal(2, job.TotalSourceCount);
            Assert.Single(job.ContentTable.Rows);
            Assert.Equal(@"C:\data\c", job.ContentTable.Rows[0]["SourcePath"]);
            job.ReadAsPage(0, 1);
            Assert.Equal(@"C:\data\a,b", job.ContentTable.Rows[0]["SourcePath"]);
        }

        // The items saved on the items page come back when the job is opened again,
        // under the names the page reads them by, with their counts at nought.
        [Fact]
        public void SavedItemsAreReadBackForEditing()
        {
            var job = new TaskSettings("Shares E", ImportType);
            long count = 0;
            job.ItemsToImport.Add(null, @"C:\data\e", "Shared Documents", true, "Yes", "HWC", "", ref count, "", "", "", null);
            job.ContentFileName = job.TaskSettingsCSVFile;
            job.ItemsToImport.ContentFileName = job.ContentFileName;
            job.ItemsToImport.Save();
            job.Save(false);

            var row = Assert.Single(new TaskSettings("Shares E", ImportType).ItemsToImport.ContentTable.Rows.Cast<System.Data.DataRow>());

            Assert.Equal(@"C:\data\e", row["FilePath"]);
            Assert.Equal("Shared Documents", row["TargetPath"]);
            Assert.Equal("Yes", row["CreateTopLevelFolder"]);
            Assert.Equal("HWC", row["FolderTraversalOption"]);
            Assert.Equal("", row["ContainingListID"]);
            Assert.Equal(0, System.Convert.ToInt32(row["New_Items"].ToString()));
        }
    }
}
