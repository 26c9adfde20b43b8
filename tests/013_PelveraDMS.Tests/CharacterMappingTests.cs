using System.Linq;
using Xunit;

namespace Pelvera.DMS.Tests
{
    public class CharacterMappingTests : DataFolderTest
    {
        // A naming rule profile is saved in the configuration folder and loads back.
        [Fact]
        public void SavedProfileLoadsBack()
        {
            var mapping = new CharacterMapping(false);
            mapping.Add("Safe names");
            mapping.Add("Safe names", "#", "_");
            mapping.Add("Safe names", "%", "pct");
            mapping.Save(false);

            var read = new CharacterMapping(false);
            Assert.Contains("Safe names", read.Profiles());
            var rows = read.Mappings("Safe names");
            Assert.Equal(new[] { "#", "%" }, rows.Select(r => (string)r["Chars"]).OrderBy(c => c));
            Assert.Equal("pct", rows.Single(r => (string)r["Chars"] == "%")["Replace"]);
            Assert.False(new CharacterMapping(true).Exists("Safe names"));
        }

        // A deleted profile is gone after the next save.
        [Fact]
        public void DeletedProfileIsNotSaved()
        {
            var mapping = new CharacterMapping(false);
            mapping.Add("Old");
            mapping.Add("Old", "&", "and");
            mapping.Save(false);
            Assert.True(mapping.Delete("Old"));
            mapping.Save(false);

            Assert.False(new CharacterMapping(false).Exists("Old"));
        }

        // A deleted profile leaves the list at once, before the next save.
        [Fact]
        public void DeletedProfileLeavesTheList()
        {
            var mapping = new CharacterMapping(false);
            mapping.Add("Old");
            mapping.Add("Kept");
            mapping.Save(false);
            mapping.Delete("Old");

            Assert.Equal(new[] { "Kept" }, mapping.Profiles());
        }

        // A second rule for the same characters is ignored; a cleared profile takes new rules.
        [Fact]
        public void RepeatedRuleIsIgnoredAndClearedProfileRefills()
        {
            var mapping = new CharacterMapping(false);
            mapping.Add("A");
            mapping.Add("A", "#", "_");
            mapping.Add("A", "#", "x");
            mapping.Add("B");
            mapping.Add("B", "&", "and");
            mapping.Clear("B");
            mapping.Add("B", "+", "plus");
            mapping.Save(false);

            var read = new CharacterMapping(false);
            Assert.Equal("_", Assert.Single(read.Mappings("A"))["Replace"]);
            Assert.Equal("+", Assert.Single(read.Mappings("B"))["Chars"]);
        }
    }
}
