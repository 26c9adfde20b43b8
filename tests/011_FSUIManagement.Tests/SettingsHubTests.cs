using FSUIManagement.MigrationSettings;
using Xunit;

namespace FSUIManagement.Tests
{
    public class SettingsHubTests
    {
        // The settings hub shows the tile set of the wizard's mode. Item batching has no
        // batch-file step, so it gets the set with the Batch File tile; the modes whose batch file
        // is a step of its own get sets without one, list updating the one on the list options.
        [Fact]
        public void EachWizardModeGetsItsTileSet()
        {
            Assert.Equal(nameof(JobTypes.SharePointOnline), CommonResources.JobTypeOf("FileBatchingMode"));
            Assert.Equal(nameof(JobTypes.OnPremises), CommonResources.JobTypeOf("NATIVEImportMode"));
            Assert.Equal(nameof(JobTypes.OnPremises), CommonResources.JobTypeOf("FileExporterMode"));
            Assert.Equal(nameof(JobTypes.NTFS), CommonResources.JobTypeOf("FileUpdatingMode"));
        }
    }
}
