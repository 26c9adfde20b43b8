using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.SPContentOptions;
using Pelvera.XPlica.Exporting.Model.WebParts;
using Xunit;

namespace SPUIManagement.Tests
{
    public class TaskSettingsTests : DataFolderTest
    {
        const string CopyType = "SharePointOnline";

        // Finish saves the SharePoint job with its mapping templates, options and
        // category; opening the job by name reads them back.
        [Fact]
        public void SavedCopyJobIsReadBackByName()
        {
            var job = TaskSettings.CreateInstance("Sites A", CopyType);
            job.Description = "Intranet";
            job.Category = "Blue";
            job.Lookup.ColumnMappingTemplate = "Sites A";
            job.Lookup.UserTemplateName = "Users";
            job.BatchOptions.MigrationOption = MigrationNonMigrationSettings.QMIGRATION;
            job.Webparts.optionType = WebpartOptionsType.MigrateSiteWebPartsOnly;
            job.SharePointContentOptions.WorkflowType = WorkflowTypes.ListWorkflow;
            job.Metadata.Views.Add("All Items");
            job.ListRuleSettings.ApplyMigrationCondition = true;
            job.ListMetadataRules.Add(new MigrationRules("Title equals A", "<Eq>Title A</Eq>"));
            job.Save(false, true, false);

            var read = TaskSettings.CreateInstance("Sites A", CopyType);

            Assert.Equal(CopyType, read.TaskType);
            Assert.Equal("Intranet", read.Description);
            Assert.Equal("Blue", read.CategoryName);
            Assert.Equal("Sites A", read.Lookup.ColumnMappingTemplate);
            Assert.Equal("Users", read.Lookup.UserTemplateName);
            Assert.Equal(MigrationNonMigrationSettings.QMIGRATION, read.BatchOptions.MigrationOption);
            Assert.Equal(WebpartOptionsType.MigrateSiteWebPartsOnly, read.Webparts.optionType);
            Assert.Equal(WorkflowTypes.ListWorkflow, read.SharePointContentOptions.WorkflowType);
            Assert.Equal(new[] { "All Items" }, read.Metadata.Views);
            Assert.True(read.ListRuleSettings.ApplyMigrationCondition);
            Assert.Equal("<Eq>Title A</Eq>", Assert.Single(read.ListMetadataRules).InternalRule);
        }

        // The job list reads every task with each model in turn: a file-share job read by the
        // SharePoint model still gives its name, type and description.
        [Fact]
        public void FileShareJobIsReadByTheSharePointModel()
        {
            var fileShareJob = new Pelvera.Dockit.Importing.Model.TaskSettings("Shares D", "Import");
            fileShareJob.Description = "Share";
            fileShareJob.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.AppendText;
            fileShareJob.Save(false);

            var read = TaskSettings.CreateInstance("Shares D", "Import");

            Assert.Equal("Import", read.TaskType);
            Assert.Equal("Share", read.Description);
        }

        // The traversal dialogs keep one row per source and target; updating it again
        // changes that row, and the rows are saved with the job.
        [Fact]
        public void ExportItemOptionsAreKeptPerSourceAndTarget()
        {
            var job = TaskSettings.CreateInstance("Sites B", CopyType);
            job.ExportItems.Update("http://a/sites/x", "http://b/sites/x", "FullStructure", false);
            job.ExportItems.Update("http://a/sites/y", "http://b/sites/y", "TopLevelOnly", false);
            job.ExportItems.Update("http://a/sites/x", "http://b/sites/x", "IgnoreStructure", true);
            job.Save(false);

            var read = TaskSettings.CreateInstance("Sites B", CopyType);

            Assert.Equal(2, read.ExportItems.ContentTable.Rows.Count);
            var row = read.ExportItems.Find("http://a/sites/x", "http://b/sites/x");
            Assert.Equal("IgnoreStructure", row["TraversalOptions"]);
            Assert.True((bool)row["ApplyAll"]);
            Assert.Null(read.ExportItems.Find("http://a/sites/z", "http://b/sites/z"));
        }
    }
}
