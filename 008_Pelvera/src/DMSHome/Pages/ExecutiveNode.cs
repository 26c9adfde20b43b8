using Microsoft.AspNet.SignalR;
using System;

namespace DMSHome.Pages
{
    /// <summary>
    /// Represents the executive node.
    /// </summary>
    public sealed class ExecutiveNode
    {
        /// <summary>
        /// The _name.
        /// </summary>
        private readonly String _name;

        /// <summary>
        /// The _connection identifier.
        /// </summary>
        private readonly String _connectionId;

        /// <summary>
        /// The _job identifier.
        /// </summary>
        private readonly Guid _jobID;

        /// <summary>
        /// Initializes a new instance of the <see cref="ExecutiveNode"/> class.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <param name="jobId">The job identifier.</param>
        /// <param name="connectionId">The connection identifier.</param>
        public ExecutiveNode(String name, Guid jobId, String connectionId)
        {
            _name = name;
            _jobID = jobId;
            _connectionId = connectionId;
        }

        /// <summary>
        /// Gets the context.
        /// </summary>
        /// <value>
        /// The context.
        /// </value>
        public IHubContext Context
        {
            // The hub context is fetched on every access rather than stored, so a node holds only
            // plain values.
            get { return GlobalHost.ConnectionManager.GetHubContext<DMSHub>(); }
        }

        /// <summary>
        /// Gets the client.
        /// </summary>
        /// <value>
        /// The client.
        /// </value>
        public dynamic Client
        {
            // Addresses just the stored connection; after a reconnect the registry holds a new
            // node with the new id, so an old instance still targets the stale connection.
            get { return Context.Clients.Client(_connectionId); }
        }

        /// <summary>
        /// Gets the name.
        /// </summary>
        /// <value>
        /// The name.
        /// </value>
        public String Name
        {
            get
            {
                return _name;
            }
        }

        /// <summary>
        /// Gets the job identifier.
        /// </summary>
        /// <value>
        /// The job identifier.
        /// </value>
        public Guid JobID
        {
            get
            {
                return _jobID;
            }
        }

        /// <summary>
        /// Gets the connection identifier.
        /// </summary>
        /// <value>
        /// The connection identifier.
        /// </value>
        public String ConnectionId
        {
            get
            {
                return _connectionId;
            }
        }
    }
}
