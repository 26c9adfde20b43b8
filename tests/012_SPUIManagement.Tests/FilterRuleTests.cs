using Pelvera.XPlica.Exporting.Model;
using SPUIManagement.Dialogs;
using Xunit;

namespace SPUIManagement.Tests
{
    public class FilterRuleTests : DataFolderTest
    {
        // A condition built on the conditions page is saved with the job as a rule with
        // its sub-rule; the filter page shows it again from the saved job with the same condition.
        [Fact]
        public void ConditionIsSavedAndShownAgain()
        {
            var built = new RuleInfo("Modified after 2020", "<Gt>Modified 2020</Gt>", "Gt", "2020-01-01", "DateTime", "And");
            var rule = new MigrationRules(built.DisplayRule, built.InternalRule);
            rule.SubRules = new MetadataSubRules(built.SubRule.DisplayName, built.SubRule.InternalName, built.SubRule.RuleOperator, built.SubRule.Value, built.SubRule.Type, built.SubRule.Relation);
            var job = TaskSettings.CreateInstance("Sites R", "SharePointOnline");
            job.ItemMetadataRules.Add(rule);
            job.Save(false);

            var saved = Assert.Single(TaskSettings.CreateInstance("Sites R", "SharePointOnline").ItemMetadataRules);
            var shown = new RuleInfo(saved.DisplayRule, saved.InternalRule, saved.SubRules);

            Assert.Equal("Modified after 2020", shown.ToString());
            Assert.Equal("Gt", shown.SubRule.RuleOperator);
            Assert.Equal("2020-01-01", shown.SubRule.Value);
            Assert.Equal("And", shown.SubRule.Relation);
        }
    }
}
