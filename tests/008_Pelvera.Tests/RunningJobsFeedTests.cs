using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR.Client;
using Microsoft.Owin.Hosting;
using Xunit;

namespace DockitMigrator.Tests
{
    // J008-15: the job list hosts the running-jobs feed the way Home does (WebApp.Start of the
    // SignalR startup), and a runner's report reaches the hub by its name. The hub hands the
    // report on to the job list on the WPF dispatcher, which does not run under Mono.
    public class RunningJobsFeedTests
    {
        [Fact]
        public async Task RunnersReportReachesTheHostedHub()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            string url = "http://localhost:" + ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            using (WebApp.Start<DocKITWebLibrary.SignalRStartup>(url))
            using (var connection = new HubConnection(url))
            {
                IHubProxy hub = connection.CreateHubProxy("DMSHub");
                await connection.Start();
                Assert.Equal(ConnectionState.Connected, connection.State);

                var report = new Pelvera.DMS.SignalR { TaskName = "Shares A", Tasktype = "Dockit.Import", Status = "Running", ItemsToProcess = "10 Files, 2 Folders" };
                await hub.Invoke("RunningJobs", report);
            }
        }
    }
}
