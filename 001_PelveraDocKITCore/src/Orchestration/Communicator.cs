/*
 * SignalR hub, exposed to clients as DocKITExpressHub, that tracks connections and relays upload
 * reports. Connect, reconnect and disconnect events log the connection ID. When
 * NodeRegistrar.IsNode accepts the connection context, they also add or remove it in
 * NodeRegistrar. A new connection is sent its client ID. Clients call ReportStatistics and
 * ReportProgress to push upload reports, and both go to Monitor.ProcessIndicator.
 */
using System;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Orchestration
{
    [HubName("DocKITExpressHub")]
    public class Communicator : Hub
    {
        public override Task OnConnected()
        {
            #region Communicator

            // Logging on connect goes through LogService.Trace, while disconnect and reconnect
            // write to the log writer directly.
            LogService.Trace(() =>
            {
                LogService.ActiveLogWriter.WriteLine(guid, ata.µψ(), ata.µω(), Context.ConnectionId);
            });

            if (NodeRegistrar.IsNode(Context))
            {
                NodeRegistrar.RegisterNode(Context);
            }

            #endregion Communicator

            // Pushes the client ID to the caller through SetConnectedClientID; the call runs on
            // the thread pool and OnConnected does not wait for it.
            GetConnectedClient();

            return base.OnConnected();
        }

        public override Task OnDisconnected(bool stopCalled)
        {
            #region Communicator

            LogService.ActiveLogWriter.WriteLine(guid, ata.µψ(), ata.µϋ(), Context.ConnectionId);

            if (NodeRegistrar.IsNode(Context))
            {
                NodeRegistrar.UnregisterNode(Context);
            }

            #endregion Communicator

            return base.OnDisconnected(stopCalled);
        }

        public override Task OnReconnected()
        {
            #region Communicator

            LogService.ActiveLogWriter.WriteLine(guid, ata.µψ(), ata.µϊ(), Context.ConnectionId);

            if (NodeRegistrar.IsNode(Context))
            {
                NodeRegistrar.RegisterNode(Context);
            }

            #endregion Communicator

            return base.OnReconnected();
        }

        private Task GetConnectedClient()
        {
            return Task.Run(() => Clients.Caller.SetConnectedClientID(ata.µχ()));
        }

        public void ReportStatistics(CMPackageCloudUploadStatisticsReport report)
        {
            Monitor.ProcessIndicator.ReportProgress(report);
        }

        public void ReportProgress(CMPackageCloudUploadProgressReport progress)
        {
            Monitor.ProcessIndicator.ReportProgress(progress);
        }

        /// <summary>
        /// Set once per hub instance and written with every log line as its first argument.
        /// </summary>
        private readonly Guid guid = Guid.NewGuid();
    }
}
