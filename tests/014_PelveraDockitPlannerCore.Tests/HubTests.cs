using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Orchestration;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Xunit;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    public class HubTests : LogFolderTest
    {
        public HubTests()
        {
            Pelvera.DocKIT.Core.Product.CommonApplicationDataFolderPath = _folder;
        }

        public override void Dispose()
        {
            Topology.Delete();
            base.Dispose();
        }

        // A hub started again in this process after it has answered lets a job's connection time out, so one
        // test covers the hub's address and a job's report.
        [Fact]
        public async Task TheHubLeavesItsAddressForJobsAndPassesTheirReportsOn()
        {
            var indicator = new Indicator();
            Monitor.ProcessIndicator = indicator;
            Assert.True(await Topology.CreateAsync(), Topology.HubMessage);
            string[] hubFile = File.ReadAllLines(Assert.Single(Directory.GetFiles(_folder, "*.hub")));
            string hubUrl = Array.Find(hubFile, l => l.StartsWith("http://"));
            using (var client = new HttpClient())
            {
                // A job connects to the address in the hub file; the hub answers its negotiation.
                string reply = await client.GetStringAsync(hubUrl + "signalr/negotiate?clientProtocol=1.5");
                Assert.Contains("\"ConnectionId\"", reply);
            }

            Pelvera.DocKIT.Core.Product.ProjectName = "Planner job";
            Pelvera.DocKIT.Core.Product.JobId = Guid.NewGuid();
            await Executive.CommenceAsync();
            using (Executive.Current)
            {
                await Executive.Current.SendReport(new SharePointStatisticsReport { TaskName = "Task 1", TotalLists = "3" });
                for (int i = 0; i < 50 && indicator.Statistics == null; i++)
                    await Task.Delay(100);
            }
            Assert.Equal("Task 1", indicator.Statistics?.TaskName);
            Assert.Equal("3", indicator.Statistics.TotalLists);
        }

        // Nothing in the program shows the planner hub's progress: the test stands where a screen would.
        private class Indicator : IProcessIndicator
        {
            public SharePointStatisticsReport Statistics;
            public void ReportProgress(SharePointStatisticsReport statistics) => Statistics = statistics;
            public void ReportProgress(SharePointSourceHandler progress) { }
        }
    }
}
