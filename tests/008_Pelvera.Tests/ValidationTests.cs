using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    public class ValidationTests : UserDataFolderTest
    {
        /// <summary>
        /// The validation screen's run checks the project's batch file once for each chosen
        /// check: the names check fails on a file name SharePoint refuses, the URL check passes;
        /// after a reload the screen reads the refused file back from the names check's report.
        /// </summary>
        [Fact]
        public async Task EachChosenCheckReportsItsOutcome()
        {
            LogService.CloseLogWriter();
            Product.InitializeLoggingService();
            try
            {
                var project = new ProjectSettings { Name = "Checked" };
                await project.SaveAsync();
                project.ProjectValidationFolder = Path.Combine(Product.ProjectsFolderPath, project.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                string share = Path.Combine(_data, "share");
                Directory.CreateDirectory(share);
                File.WriteAllText(Path.Combine(share, "q#2.csv"), "a");
                File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", share + ",https://tenant.example/sites/t/Shared Documents" });

                var results = new Dictionary<ValidatorType, bool>();
                bool completed = false;
                var service = new ValidatorService(project, new List<ValidatorType> { ValidatorType.ValidNames, ValidatorType.UrlLength }, null, null, new CancellationTokenSource());
                await service.StartAsync(r => results[r.ValidatorType] = r.IsSucceed, () => completed = true);

                Assert.True(completed);
                Assert.False(results[ValidatorType.ValidNames]);
                Assert.True(results[ValidatorType.UrlLength]);
                // Opened again as the dashboard opens it; the screen it is handed to sets the folder
                // in its constructor, which Mono cannot load (WPF's BindingOperations), so the
                // test sets it as that constructor does.
                var reloaded = await ProjectSettings.LoadProjectAsync("Checked");
                reloaded.ProjectValidationFolder = Path.Combine(Product.ProjectsFolderPath, reloaded.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                Assert.Equal(Path.Combine(share, "q#2.csv"), Assert.Single(await new ValidationActvityViewer(ValidatorType.ValidNames, reloaded).ReadLogs()).Source);
                Assert.Empty(await new ValidationActvityViewer(ValidatorType.UrlLength, reloaded).ReadLogs());

                // The job screens' own checks keep their findings too: a source that is gone fails
                // the source location check, whose report names it whole, comma and all.
                string gone = Path.Combine(_data, "Smith, John");
                File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath", "\"" + gone + "\",https://tenant.example/sites/t/Shared Documents" });
                await new ValidatorService(project, new List<ValidatorType> { ValidatorType.SourceContainer }, null, null, new CancellationTokenSource()).StartAsync(null, null);
                var row = Assert.Single(await new ValidationActvityViewer(ValidatorType.SourceContainer, reloaded).ReadLogs());
                Assert.Equal(new[] { gone, "https://tenant.example/sites/t/Shared Documents" }, new[] { row.Source, row.Destination });
            }
            finally
            {
                LogService.CloseLogWriter();
            }
        }
    }
}
