using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class ActivityLogTests
    {
        [Fact]
        public async Task ActivityLogIsExportedWithEachItemsStatus()
        {
            var logs = Path.Combine(Path.GetTempPath(), "dockit-activity-" + Guid.NewGuid().ToString("N"), "Logs");
            Directory.CreateDirectory(logs);
            File.WriteAllLines(Path.Combine(logs, "DockitActivity.log"), new[]
            {
                "ActivityDate,SourceIndex,Container,WebID,UniqueID,Path,Type,Blob,Destination,MD5,Size,Status,Remarks,ActionResult",
                "2026-01-01,1,0,w1,a1,/share/a.txt,File,blob/a,/sites/t/Docs/a.txt,m1,10,,,1",
                "2026-01-01,2,0,w1,b2,/share/b.txt,File,blob/b,/sites/t/Docs/b.txt,m2,20,,denied,-1",
                "2026-01-01,0,0,w1,c3,/share/c.txt,File,blob/c,/sites/t/Docs/c.txt,m3,30,,,1",
                "2026-01-01,3,0,w1,d4,/share,Web,,/sites/t,,0,,,1",
                "2026-01-01,4,7,w1,e5,/share/e.txt,File,blob/e,/sites/t/Docs/e.txt,m5,50,,,5",
            });

            using (var generator = new ActivityLogGenerator(JobType.Office365, logs))
            {
                Assert.True(await generator.PrepareAsync());
                await generator.GenerateAsync();
            }

            var rows = File.ReadAllLines(Path.Combine(logs, "DockitActivity.csv"));
            // The header and the three file rows: index 0 and the site row are not exported.
            Assert.Equal(4, rows.Length);
            Assert.EndsWith("\"Success\"; \"\"", rows[1]);
            Assert.EndsWith("-1; \"Failed\"; \"denied\"", rows[2]);
            // Container 7 has no package information: its package was never built.
            Assert.Contains("Cancelled; \"Failed\"; \" Building migration package failed\"", rows[3]);
            Assert.True(File.Exists(Path.Combine(logs, "MigrationStatistics.xml")));
        }
    }
}
