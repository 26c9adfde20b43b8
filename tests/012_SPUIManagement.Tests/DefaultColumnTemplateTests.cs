using Pelvera.DMS.Controls;
using Xunit;

namespace SPUIManagement.Tests
{
    public class DefaultColumnTemplateTests : DataFolderTest
    {
        // The mapping page writes its default column template with its own option names
        // (dates and users from a named field, modified-by as the current user); reopening the
        // template by name reads them back as the mapping settings' options.
        [Fact]
        public void DefaultColumnTemplateKeepsThePageOptions()
        {
            var template = MappingSettings.CreateInstance("Default", false);
            template.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UsingDockitFieldRule;
            template.MetadataSettings.FileCreatedDate = "Created";
            template.MetadataSettings.FileModifiedByOptions = MetadataSystemUserUpdateOptions.UseCurrentUser;
            template.Save();

            var read = MappingSettings.CreateInstance("Default", false).MetadataSettings;

            Assert.Equal(MetadataSystemDateUpdateOptions.MetadataFile, read.FileCreatedDateOptions);
            Assert.Equal("Created", read.FileCreatedDate);
            Assert.Equal(MetadataSystemUserUpdateOptions.CurrentlyLoggedOnUser, read.FileModifiedByOptions);
        }
    }
}
