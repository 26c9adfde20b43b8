using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // A new job connects only once its name passes the connection panel's
    // check, since the name becomes the job's folder and file names.
    public class ConnectionTests
    {
        [Fact]
        public void JobNameMustFitAFolderName()
        {
            Assert.Equal(string.Empty, Validate.validation("Finance 2024 move"));
            Assert.NotEqual(string.Empty, Validate.validation(new string('a', 101)));
            Assert.NotEqual(string.Empty, Validate.validation("Finance: 2024"));
            Assert.NotEqual(string.Empty, Validate.validation("Finance/2024"));
        }

        // The connect step asks the connection view model first: no job name, or one that is no
        // folder name, stops it; an on-premises job also needs its online site address.
        [Fact]
        public void ConnectWaitsForAJobNameAndAnOnPremisesJobsOnlineSite()
        {
            var panel = new SPConnectionPanelViewModel();
            var connection = panel._spConnectionViewModel;
            Assert.False(connection.Validate());
            Assert.NotEqual(string.Empty, panel._jobDetailsViewModel.ErrorMsg);
            panel.projectName = "Finance: 2024";
            Assert.False(connection.Validate());
            panel.projectName = "Finance 2024";
            Assert.True(connection.Validate());
            Assert.Equal(string.Empty, panel._jobDetailsViewModel.ErrorMsg);
            connection.TypeOfMigration = MigrationType.SPOnPremises;
            Assert.False(connection.Validate());
            connection.SPOSiteConnectionUrl = "https://tenant.example/sites/t";
            Assert.True(connection.Validate());
        }
    }
}
