using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The results of a validation check are read back from the check's log, its columns
    // by the names its first line gives them; a check that left no log found nothing.
    public class ValidationResultsTests : UserDataFolderTest
    {
        [Fact]
        public async Task ACheckLogIsReadBackAsItsResults()
        {
            var settings = new ProjectSettings { Name = "Checked", ProjectValidationFolder = Path.Combine(_data, "Validation") };
            Directory.CreateDirectory(settings.ProjectValidationFolder);
            File.WriteAllLines(settings.GetValidationLogFullPath(ValidatorType.ValidNames, true), new[]
            {
                "Remarks,Source,Destination",
                "Name has a #,C:/share/q#2.csv,https://t.example/sites/t/Docs/q#2.csv"
            });

            var results = await new ValidationActvityViewer(ValidatorType.ValidNames, settings).ReadLogs();

            var result = Assert.Single(results);
            Assert.Equal(new[] { "C:/share/q#2.csv", "https://t.example/sites/t/Docs/q#2.csv", "Name has a #" }, new[] { result.Source, result.Destination, result.Remarks });
            Assert.Empty(await new ValidationActvityViewer(ValidatorType.UrlLength, settings).ReadLogs());
        }
    }
}
