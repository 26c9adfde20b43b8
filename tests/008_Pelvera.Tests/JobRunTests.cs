using System.IO;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // J008-10: a saved project run from the program goes to the job runner beside it, which
    // records the run's outcome in the project's history; without a licence the run ends there.
    public class JobRunTests : UserDataFolderTest
    {
        [Fact]
        public void ASavedProjectRunsInTheRunnerAndItsOutcomeIsRecorded()
        {
            new ProjectSettings { Name = "Nightly", Url = "http://127.0.0.1/sites/n", SiteName = "N", MigrationJobType = JobType.SPOnPremises }.SaveAsync().Wait();
            // The runner reads where the user data lives from the product's configuration.
            var manager = new ProductConfigurationManager();
            string file = Path.Combine(Product.CommonApplicationDataFolderPath, "ProductConfiguration.xml");
            byte[] saved = File.Exists(file) ? File.ReadAllBytes(file) : null;
            Directory.CreateDirectory(Product.CommonApplicationDataFolderPath);
            manager.Configuration.CommonUserDataFolderPath = _data;
            manager.Save();
            try
            {
                using (var runner = JobRun.Start("Nightly"))
                    Assert.True(runner.WaitForExit(120000));

                var information = JobRun.LastOutcome("Nightly");
                Assert.Equal("Nightly", information.Project);
                Assert.Equal(ExecutionResult.EvalExpired, information.Result);
            }
            finally
            {
                if (saved != null) File.WriteAllBytes(file, saved); else File.Delete(file);
            }
        }
    }
}
