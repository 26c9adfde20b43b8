using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Xunit;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    public class StoreTests : LogFolderTest
    {
        [Fact]
        public async Task FindingsAndHistoryAreReadBackFromTheStore()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            await handler.WriteInfo("Web", "", "http://source/sites/a", "http://target/sites/a", "Feature", "publishing", "Warning", "missing", "Features");
            await handler.WriteInfo("Web", "Docs", "http://source/sites/a", "http://target/sites/a", "Column", "Region", "Failed", "other type", "Columns");

            List<ValidationReport> all = await handler.GetPreValidationResultsAsync(CancellationToken.None, "");
            Assert.Equal(new[] { "Features", "Columns" }, all.Select(r => r.Category));
            ValidationReport column = Assert.Single(await handler.GetPreValidationResultsAsync(CancellationToken.None, "Columns"));
            Assert.Equal("Docs", column.ListTitle);
            Assert.Equal("Region", column.Object);

            SharePointStatisticsReport report = handler.StatisticsReporter;
            report.TaskName = "Task 1";
            report.SourceSharePoint = "http://source/sites/a";
            report.TargetSharePoint = "http://target/sites/a";
            report.TotalLists = "2";
            await handler.SaveTaskHistoryAsync();

            TaskHistoryReport history = Assert.Single(await handler.GetTaskHistoryResultsAsync(CancellationToken.None));
            Assert.Equal("Task 1", history.TaskName);
            Assert.Equal("http://target/sites/a", history.target);
            Assert.Equal("2", history.TotalLists);
            handler.CloseSQLiteConnection();
        }
    }
}
