using System;
using System.IO;
using System.Linq;
using DockitControls;
using DockitControls.Model;
using DockitControls.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // A permission mapping template edited on the mapping page is saved with its complete
    // rows only, and opening it again shows those rows and one empty row to add to.
    public class PermissionMappingTests : TaskDataFolderTest
    {
        [Fact]
        public void SavedTemplateOpensWithItsCompleteRows()
        {
            var edited = new PermissionMappingViewModel { TemplateType = TemplateType.SharePoint, IsNew = true, Templatename = "Contoso" };
            edited.Load();
            edited.PermissionItems.Insert(0, new PermissionMappingModel { SourcePermissionName = "Contribute", TargetPermissionName = "Edit" });
            edited.PermissionItems.Insert(1, new PermissionMappingModel { SourcePermissionName = "Design" });
            edited.SavePermissionmapping();

            string file = Pelvera.XPlica.UserMappingSettings.GetTemplateFile("Contoso", false, false, true);
            var reopened = new PermissionMappingViewModel { TemplateType = TemplateType.SharePoint, PermissionMappigFile = file };
            reopened.Load();

            Assert.Equal(new[] { "Contribute", "" }, reopened.PermissionItems.Select(i => i.SourcePermissionName));
            Assert.Equal("Edit", reopened.PermissionItems[0].TargetPermissionName);
        }
    }
}
