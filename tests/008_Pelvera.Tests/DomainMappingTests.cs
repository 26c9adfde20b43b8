using System;
using System.IO;
using DockitControls;
using DockitControls.Model;
using DockitControls.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // A domain mapping template edited on the mapping page is saved, without its blank
    // entry row, as the template's file in the user data folder's domain mapping folder.
    public class DomainMappingTests : TaskDataFolderTest
    {
        [Fact]
        public void SavingANewTemplateWritesItsCompleteRowsToTheDomainMappingFile()
        {
            var viewModel = new DomainMappingViewModel { TemplateType = TemplateType.FileShare, IsNew = true, Templatename = "Contoso" };
            viewModel.DomainMappingItems.Add(new DomainMappingModel { SourceDomainName = "OLDCORP", TargetDomainName = "contoso.com" });
            viewModel.DomainMappingItems.Add(new DomainMappingModel { SourceDomainName = "", TargetDomainName = "" });

            viewModel.SaveDomainmapping();

            Assert.True(File.Exists(Path.Combine(Pelvera.XPlica.TaskManagerBase.DomainMappingFolderPath, "Contoso.xml")));
            var saved = Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso", false, true, false, false);
            var domain = Assert.Single(saved.PermissionsMapping.DomainsList);
            Assert.Equal("OLDCORP", domain.Source);
            Assert.Equal("contoso.com", domain.Destination);
        }
    }
}
