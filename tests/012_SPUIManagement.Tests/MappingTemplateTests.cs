using System.IO;
using System.Linq;
using Pelvera.DMS.Controls;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Xunit;

namespace SPUIManagement.Tests
{
    public class MappingTemplateTests : DataFolderTest
    {
        // The hub's user mapping tile saves its rows as a user template and the job keeps
        // the template's name; the reopened job's tile reads the rows back by that name.
        [Fact]
        public void UserMappingTemplateIsReadBackThroughTheJob()
        {
            var template = UserMappingSettings.CreateInstance("Users A", true, false, false, false);
            template.TemplateName = "Users A";
            template.PermissionsMapping.UsersList.Add(new MappingUsers { Source = "ann@a.com", Destination = "ann@b.com" });
            template.Save(true, false, false);
            var job = TaskSettings.CreateInstance("Sites U", "SharePointOnline");
            job.Lookup.UserTemplateName = "Users A";
            job.Save(false);

            string name = TaskSettings.CreateInstance("Sites U", "SharePointOnline").Lookup.UserTemplateName;
            var users = UserMappingSettings.CreateInstance(name, true, false, false, false).PermissionsMapping.UsersList;

            Assert.Equal("ann@b.com", Assert.Single(users).Destination);
            Assert.Empty(UserMappingSettings.CreateInstance(name, false, false, true, false).PermissionsMapping.UsersList);
        }

        // A column template saved through the mapping pages' settings class is listed by
        // the pages' column template list (the file names of the column mapping folder) and
        // reopens by that name.
        [Fact]
        public void SavedColumnTemplateIsListedAndReopensByName()
        {
            var template = Pelvera.XPlica.MappingSettings.CreateInstance("Sites C", false);
            template.ColumnMapping.Columns.Add(new MappingColumns("Title", "", "Name", ""));
            template.Save();

            var listed = Directory.GetFiles(TaskManagerBase.ColumnMappingFolderPath).Select(p => new FileInfo(p).Name.Replace(SPUIManagement.Local.Language.XMLFILEEXTENTION, ""));
            Assert.Equal(new[] { "Sites C" }, listed);
            Assert.Equal("Name", Assert.Single(Pelvera.XPlica.MappingSettings.CreateInstance("Sites C", false).ColumnMapping.Columns).Source);
        }
    }
}
