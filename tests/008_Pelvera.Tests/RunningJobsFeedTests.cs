using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Client;
using Microsoft.AspNet.SignalR.Hubs;
using Microsoft.Owin.Hosting;
using Xunit;

namespace DockitMigrator.Tests
{
    // The job list hosts the running-jobs feed the way Home does (WebApp.Start of the
    // SignalR startup), and a runner's report reaches the hub's RunningJobs with its values. The
    // hub hands the report on to the job list on the WPF dispatcher, which does not run under Mono.
    public class RunningJobsFeedTests
    {
        // Notes what the hubs receive, at the point of the pipeline where the program's own error
        // module sits.
        private sealed class Received : HubPipelineModule
        {
            public readonly TaskCompletionSource<IHubIncomingInvokerContext> Call = new TaskCompletionSource<IHubIncomingInvokerContext>();

            protected override bool OnBeforeIncoming(IHubIncomingInvokerContext context)
            {
                Call.TrySetResult(context);
                return base.OnBeforeIncoming(context);
            }
        }

        [Fact]
        public async Task RunnersReportReachesTheHostedHub()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            string url = "http://localhost:" + ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            var received = new Received();
            GlobalHost.HubPipeline.AddModule(received);

            using (WebApp.Start<DocKITWebLibrary.SignalRStartup>(url))
            using (var connection = new HubConnection(url))
            {
                IHubProxy hub = connection.CreateHubProxy("DMSHub");
                await connection.Start();

                var report = new Pelvera.DMS.SignalR { TaskName = "Shares A", Tasktype = "Dockit.Import", Status = "Running", ItemsToProcess = "10 Files, 2 Folders" };
                await hub.Invoke("RunningJobs", report);

                IHubIncomingInvokerContext call = await received.Call.Task;
                Assert.IsType<DMSHome.Pages.DMSHub>(call.Hub);
                Assert.Equal("RunningJobs", call.MethodDescriptor.Name);
                var reached = Assert.IsType<Pelvera.DMS.SignalR>(Assert.Single(call.Args));
                Assert.Equal(new[] { "Shares A", "Dockit.Import", "Running", "10 Files, 2 Folders" },
                    new[] { reached.TaskName, reached.Tasktype, reached.Status, reached.ItemsToProcess });
            }
        }
    }
}
