using System.Collections.Generic;
using System.IO;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // A permission mapping template saved for a file-share job is listed by the template
    // list of the mapping screen, and choosing it gives its rows back.
    public class LoadAllTemplatesTests : TaskDataFolderTest
    {
        [Fact]
        public void SavedTemplateIsListedAndItsRowsReadBack()
        {
            string folder = LoadAllTemplatesViewModel.GetTemplateFolder(TemplateCategory.PermissionMappingTemplates, false);
            Directory.CreateDirectory(folder);
            var saved = new PermissionMappingSetting { PermissionMappingItems = new List<PermissionMapping> { new PermissionMapping { Source = "Contribute", Target = "Edit" } } };
            saved.SaveAsync(Path.Combine(folder, "Contoso.xml")).GetAwaiter().GetResult();

            var list = new LoadAllTemplatesViewModel(TemplateCategory.PermissionMappingTemplates, Pelvera.DocKIT.UX.MigrationConstants.PermissionMappingTemplate, false);
            list.Load();
            Assert.Equal(new[] { "Contoso" }, list.Templates);

            list.SelectedTemplate = "Contoso";
            var rows = list.ReadSelectedAsync().GetAwaiter().GetResult();
            Assert.Equal(new[] { new KeyValuePair<string, string>("Contribute", "Edit") }, rows);

            Assert.Empty(new LoadAllTemplatesViewModel(TemplateCategory.PermissionMappingTemplates, "", true).Templates);
        }
    }
}
