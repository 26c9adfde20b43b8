using System;
using System.IO;
using System.Linq;
using DockitControls;
using DockitControls.Model;
using DockitControls.ViewModel;
using Pelvera.DMS.Controls;
using Xunit;

namespace DockitMigrator.Tests
{
    // The domain mapping grid's rules: a new row only once every row is complete and no
    // source domain stands in two rows, and a job template keeps only its complete rows.
    [Collection("user data folder")]
    public class DomainMappingRuleTests : IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "dom008-" + Guid.NewGuid().ToString("N"));
        private readonly string _previous;

        public DomainMappingRuleTests()
        {
            _previous = Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath;
            Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = _folder;
        }

        public void Dispose()
        {
            Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = _previous;
            if (Directory.Exists(_folder)) Directory.Delete(_folder, true);
        }

        private static DomainMappingViewModel Grid(string rows)
        {
            var viewModel = new DomainMappingViewModel { TemplateType = TemplateType.FileShare };
            foreach (string row in rows.Split(';'))
            {
                viewModel.DomainMappingItems.Add(new DomainMappingModel { SourceDomainName = row.Split('=')[0], TargetDomainName = row.Split('=')[1] });
            }
            // The domain pick lists come from the machine's directory, which is not asked here.
            viewModel.CancelCommand.Execute(null);
            return viewModel;
        }

        [Theory]
        [InlineData("OLDCORP=contoso.com;LEGACY=contoso.com", true)]
        [InlineData("OLDCORP=contoso.com;LEGACY,OLDCORP=contoso.com", false)]
        [InlineData("CORP=contoso.com;OLDCORP=contoso.com", true)]
        [InlineData("OLDCORP=contoso.com;LEGACY=", false)]
        public void ANewRowIsAddedOnlyToCompleteRowsWithoutARepeatedSource(string rows, bool added)
        {
            var viewModel = Grid(rows);
            int before = viewModel.DomainMappingItems.Count;

            viewModel.AddNewDomainCommand.Execute(null);

            Assert.Equal(added ? before + 1 : before, viewModel.DomainMappingItems.Count);
        }

        [Fact]
        public void AJobTemplateKeepsOnlyRowsWithASourceAndATarget()
        {
            var viewModel = Grid("OLDCORP=contoso.com;LEGACY=   ");
            viewModel.TemplateType = TemplateType.Job;
            viewModel.IsNew = true;
            viewModel.Templatename = "Finance";

            viewModel.SaveDomainmapping();

            var saved = PermissionsMappingSettings.CreateInstance("Finance", false, true, false);
            var domain = Assert.Single(saved.PermissionsMapping.DomainsList);
            Assert.Equal("OLDCORP", domain.Source);
            Assert.Equal("contoso.com", domain.Destination);
        }
    }
}
