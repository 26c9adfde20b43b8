using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Orchestration;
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

        [Fact]
        public async Task TheHubListensAndLeavesItsAddressForJobs()
        {
            Assert.True(await Topology.CreateAsync(), Topology.HubMessage);
            string[] hubFile = File.ReadAllLines(Assert.Single(Directory.GetFiles(_folder, "*.hub")));
            string hubUrl = Array.Find(hubFile, l => l.StartsWith("http://"));
            using (var client = new HttpClient())
            {
                // A job connects to the address in the hub file; the hub answers its negotiation.
                string reply = await client.GetStringAsync(hubUrl + "signalr/negotiate?clientProtocol=1.5");
                Assert.Contains("\"ConnectionId\"", reply);
            }
        }
    }
}
