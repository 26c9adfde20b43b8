/*
 * Holds one connected executive's name, job id and connection id, and lets hub code call methods
 * on that one client.
 */
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using System;

namespace Pelvera.DocKIT.Core.Orchestration
{
    public sealed class ExecutiveNode
    {
        #region Member Variables

        private readonly string name;
        private readonly string connectionId;
        private readonly Guid jobId;

        #endregion

        #region Constructor

        public ExecutiveNode(String name, Guid jobId, String connectionId)
        {
            this.name = name;
            this.jobId = jobId;
            this.connectionId = connectionId;
        }

        #endregion

        #region Public Properties

        public IHubContext Context { get { return GlobalHost.ConnectionManager.GetHubContext<Communicator>(); } }
        /// <summary>
        /// Dynamic proxy for that single connection: a method called on it, such as JobTerminate,
        /// is sent to that client. The hub context is fetched anew on each access.
        /// </summary>
        public dynamic Client { get { return Context.Clients.Client(connectionId); } }
        public String Name { get { return name; } }
        public Guid JobID { get { return jobId; } }
        public String ConnectionId { get { return connectionId; } }

        #endregion
    }
}
