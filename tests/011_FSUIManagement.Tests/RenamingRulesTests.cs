using System.Linq;
using Pelvera.DMS;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace FSUIManagement.Tests
{
    public class RenamingRulesTests : DataFolderTest
    {
        // The task page saves the renaming rules tile as the job's character mapping
        // profile, named after the job, and points the job's file and folder options at it with the
        // name limits; opening the job again shows the saved rules and one empty row to add to.
        [Fact]
        public void RenamingRulesAreSavedAsTheJobsProfile()
        {
            var job = new TaskSettings("Shares R", "Import");
            var rules = new RenamingRulesViewModel(job, false);
            rules.RenamingRules.Last().Find = "#";
            rules.RenamingRules.Last().Replace = "_";
            rules.RenamingRules.Add(new RenamingRulesModel { Find = "%", IsDelete = true });
            rules.MaxAllowedFileNameLength = 120;
            rules.SaveRenamingRulesTemplate(job);
            job.Save(false);

            var read = new TaskSettings("Shares R", "Import");
            var reopened = new RenamingRulesViewModel(read, false);

            Assert.Equal("Shares R", read.FolderOptions.CharacterMapping);
            Assert.Equal(120, read.FileOptions.MaxAllowedFileNameLength);
            Assert.Single(new CharacterMapping(false).Mappings("Shares R"));
            Assert.Equal(new[] { "#", "" }, reopened.RenamingRules.Select(r => r.Find));
            Assert.Equal("_", reopened.RenamingRules[0].Replace);
        }
    }
}
