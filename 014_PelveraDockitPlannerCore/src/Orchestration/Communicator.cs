using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using Pelvera.DocKIT.Core.Logging;
using System.Threading.Tasks;
using Pelvera.Dockit.Planner.Core.SharePoint;
using System;

namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    /// <summary>
    /// Clients connect by this hub name (Constant.MasterComm), not by the class name. It differs
    /// from the core's hub name, as SignalR refuses two hubs of one name in a process.
    /// </summary>
    [HubName(Constant.MasterComm)]
    public class Communicator : Hub
    {
        /// <summary>
        /// SignalR creates a new hub instance for each call, so this id only ties together log
        /// lines from one invocation, not from one connection.
        /// </summary>
        private readonly Guid _correlationId = Guid.NewGuid();

        public override Task OnConnected()
        {
            //Write OnConnect logs
            LogService.Trace(() =>
            {
                LogService.ActiveLogWriter.WriteLine(
                _correlationId,
                "Communicator",
                "OnConnected",
                Context.ConnectionId);
            });

            //If this is a Node, then register it now.
            if (NodeRegistrar.IsNode(Context)) NodeRegistrar.RegisterNode(Context);
            // The returned task is neither awaited nor observed, so the base OnConnected can
            // finish before the caller is notified, and a failure in the notification goes unseen.
            NotifyConnected();
            return base.OnConnected();
        }
        public override Task OnDisconnected(bool stopCalled)
        {
            // Unlike OnConnected, this is not wrapped in LogService.Trace, so it is written no
            // matter what level Trace filters on.
            LogService.ActiveLogWriter.WriteLine(
                _correlationId,
                "Communicator",
                "OnDisconnected",
                Context.ConnectionId);
            //Node is disconnected: Clean it up from registered clients list
            if (NodeRegistrar.IsNode(Context))
                NodeRegistrar.UnregisterNode(Context);
            return base.OnDisconnected(stopCalled);
        }
        /// <summary>
        /// A reconnect can reuse the same connection id, so RegisterNode may be called again for a
        /// node that is already registered.
        /// </summary>
        public override Task OnReconnected()
        {
            LogService.ActiveLogWriter.WriteLine(
                _correlationId,
                "Communicator",
                "OnReconnected",
                Context.ConnectionId);

            //If this is a Node, then register it now.
            if (NodeRegistrar.IsNode(Context))
                NodeRegistrar.RegisterNode(Context);

            return base.OnReconnected();
        }

        private Task NotifyConnected()
        {
            //Post: notify provider has connected
            return Task.Run(() =>
            {
                return Clients.Caller.notifyConnection("Collector");
            });

        }

        /// <summary>
        /// Like ReportProgress, this forwards to Monitor.ProcessIndicator, which is assumed to be
        /// set before any client calls in.
        /// </summary>
        public void ReportStatistics(SharePointStatisticsReport report)
        {
            Monitor.ProcessIndicator.ReportProgress(report);
        }

        public void ReportProgress(SharePointSourceHandler progress)
        {

            Monitor.ProcessIndicator.ReportProgress(progress);
        }

    }
}
