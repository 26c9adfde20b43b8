using System.Linq;
using Pelvera.DMS.Controls;
using Xunit;

namespace Pelvera.DMS.Tests
{
    public class MappingSettingsTests : DataFolderTest
    {
        // A column mapping template is saved in the mappings folder, loads back and can be deleted.
        [Fact]
        public void SavedTemplateLoadsBackAndIsDeleted()
        {
            var settings = MappingSettings.CreateInstance("Finance", false);
            settings.ColumnMapping.Columns.Add(new MappingColumns { Destination = "Title", type = Constants.vMetadataFilecolumn });
            settings.Save();

            Assert.True(MappingSettings.IsTemplateExists("Finance", false));
            var read = MappingSettings.CreateInstance("Finance", false);
            var column = Assert.Single(read.ColumnMapping.Columns);
            Assert.Equal("Title", column.Destination);
            Assert.Equal(Constants.vMetadataFilecolumn, column.type);

            Assert.True(read.DeleteTemplate("Finance", false));
            Assert.False(MappingSettings.IsTemplateExists("Finance", false));
        }

        // Permission mappings of a template are kept apart from its user mappings.
        [Fact]
        public void PermissionAndUserMappingsAreSeparateFiles()
        {
            var permissions = PermissionsMappingSettings.CreateInstance("Site", false, false, false);
            permissions.Save(false, false);
            Assert.True(PermissionsMappingSettings.IsTemplateExists("Site", false, false, false));
            Assert.False(PermissionsMappingSettings.IsTemplateExists("Site", true, false, false));
        }
    }
}
