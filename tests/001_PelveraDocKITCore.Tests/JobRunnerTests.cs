using System;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class JobRunnerTests
    {
        [Fact]
        public void AJobStartedWithoutALicenceEndsEvalExpired()
        {
            // The product's configuration points the run's data at the test's folder.
            string userData = Product.CommonUserDataFolderPath;
            string workingFolder = Environment.CurrentDirectory;
            Directory.CreateDirectory(Product.CommonApplicationDataFolderPath);
            var manager = new ProductConfigurationManager();
            manager.Configuration.CommonUserDataFolderPath = userData;
            manager.Save();
            var project = Product.Project;
            Product.Project = null;
            // The run opens its own log, which the tests after it keep writing to.
            LogService.CloseLogWriter();
            try
            {
                Startup.Main(new[] { "Nightly" });

                var outcome = Directory.GetFiles(Path.Combine(userData, "Histories", "Nightly"), JobExecution.FILE_NAME, SearchOption.AllDirectories).Single();
                var information = XmlSerializationManager<JobExecutionInformation>.Deserialize(outcome);
                Assert.Equal(ExecutionResult.EvalExpired, information.Result);
                Assert.Equal("Nightly", information.Project);
                Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(outcome), Product.ShortName + ".log")));
            }
            finally
            {
                Environment.CurrentDirectory = workingFolder;
                Product.Project = project;
                Product.ProjectName = "Tests";
            }
        }
    }
}
