/*
 * Server-side counterpart of the worker connection: it tracks which worker node holds which
 * SignalR connection and lets callers reach that node. NodeRegistrar keeps one ExecutiveNode per
 * node name in a concurrent dictionary. Extension methods on the hub caller context fill and empty
 * that dictionary, reading the query string and headers that Executive sets. Monitor is the public
 * entry point: it looks a node up by name and calls cancel methods on that node's client proxy.
 * Its two replaceable actions run after a successful register and after a successful unregister.
 */
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;

namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    /// <summary>
    /// Immutable record of one registered node; a re-register stores a new instance rather than
    /// changing this one.
    /// </summary>
    internal sealed class ExecutiveNode
    {
        private readonly string _name;
        private readonly string _connectionId;
        private readonly Guid _jobId;

        internal ExecutiveNode(string name, Guid jobId, string connectionId)
        {
            _name = name;
            _jobId = jobId;
            _connectionId = connectionId;
        }

        /// <summary>
        /// Resolved from GlobalHost's connection manager on each access rather than cached.
        /// </summary>
        internal IHubContext Context
        {
            get
            {
                return GlobalHost.ConnectionManager.GetHubContext<Communicator>();
            }
        }

        /// <summary>
        /// Dynamic proxy scoped to this node's connection alone; methods called on it are sent by
        /// name to that client, with no compile-time check that the client subscribes to them.
        /// </summary>
        internal dynamic Client
        {
            get
            {
                return Context.Clients.Client(_connectionId);
            }
        }

        internal string Name
        {
            get
            {
                return _name;
            }
        }

        internal Guid JobID
        {
            get
            {
                return _jobId;
            }
        }

        internal string ConnectionId
        {
            get
            {
                return _connectionId;
            }
        }
    }

    /// <summary>
    /// Monitor
    /// </summary>
    public static class Monitor
    {
        /// <summary>
        /// Gets or sets the process indicator.
        /// </summary>
        /// <value>
        /// The process indicator.
        /// </value>
        public static IProcessIndicator ProcessIndicator { get; set; }

        /// <summary>
        /// Cancels the job.
        /// </summary>
        /// <param name="name">The name.</param>
        public static void CancelJob(string name)
        {
            // For an unregistered name, GetExecutiveNode logs a warning and returns null, so the
            // cancel does nothing.
            var executiveNode = NodeRegistrar.GetExecutiveNode(name);
            if (executiveNode != null)
            {
                // The name travels with the call so that the receiving worker can compare it with
                // its own.
                executiveNode.Client.CancelJob(name);
            }
        }

        /// <summary>
        /// Cancels the job.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <param name="uniqueFileId">The unique file identifier.</param>
        /// <param name="sourceFilePath">The source file path.</param>
        public static void CancelJob(string name, Guid uniqueFileId, string sourceFilePath)
        {
            var executiveNode = NodeRegistrar.GetExecutiveNode(name);
            if (executiveNode != null)
            {
                // Uses the same lookup, but names a single file by unique id and source path for
                // the client-side CancelFile method.
                executiveNode.Client.CancelFile(name, uniqueFileId, sourceFilePath);
            }
        }

        /// <summary>
        /// The notify job enter action
        /// </summary>
        public static Action<string> NotifyOnJobEnterAction = new Action<string>((name) =>
        {
            // The default action only logs. RegisterNode skips the call when this field is null.
            LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.ErrorCategoryEx, Constant.NotificationModule, name, Constant.ExecutiveNodeRegisterEnter);
        });

        /// <summary>
        /// The notify job exit action
        /// </summary>
        public static Action<string> NotifyOnJobExitAction = new Action<string>((name) =>
        {
            // UnregisterNode calls this only when a node was actually removed.
            LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.ErrorCategoryEx, Constant.ExitNotificationModule, name, Constant.ExecutiveNodeUnRegisterEnter);
        });
    }
    /// <summary>
    /// Registry keyed by the node name header, so it tracks at most one connection per name and the
    /// latest registration for a name wins.
    /// </summary>
    internal static class NodeRegistrar
    {
        private static ConcurrentDictionary<string, ExecutiveNode> _executiveNodes = new ConcurrentDictionary<string, ExecutiveNode>();

        #region Extension Methods

        /// <summary>
        /// True only when both query-string values equal, ordinally and case-sensitively, the
        /// constants that Executive's constructor sends.
        /// </summary>
        internal static bool IsNode(this HubCallerContext context)
        {
            string name = context.QueryString[Constant.QueryStringNodeKey];
            string jobId = context.QueryString[Constant.QueryStringJobKey];

            return string.Equals(name, Constant.ErrorCategory) && string.Equals(jobId, Constant.QueryStringJobValue);
        }

        /// <summary>
        /// True only when the name header maps to a node whose stored connection id equals the
        /// caller's, ignoring case; a name registered from another connection gives false.
        /// </summary>
        internal static bool IsRegistered(this HubCallerContext context)
        {
            string nodeName = context.Headers[Constant.Label];
            string connectionId = context.ConnectionId;
            ExecutiveNode executiveNode = null;
            return _executiveNodes.TryGetValue(nodeName, out executiveNode) &&
                string.Equals(executiveNode.ConnectionId, connectionId, StringComparison.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// Adds or replaces the node for the name header and returns false when anything fails,
        /// such as a missing or unparsable job header. The update delegate always returns the new
        /// node and logs only when the connection id changed, so re-registering from the same
        /// connection quietly refreshes the job id.
        /// </summary>
        internal static bool RegisterNode(this HubCallerContext context)
        {
            var result = true;
            try
            {
                var name = context.Headers[Constant.Label];
                var jobId = new Guid(context.Headers[Constant.CurrentJobLabel]);
                var connectionId = context.ConnectionId;

                var node = new ExecutiveNode(name, jobId, connectionId);

                _executiveNodes.AddOrUpdate(name, node, (k, v) =>
                {
                    if (!string.Equals(connectionId, v.ConnectionId, StringComparison.InvariantCultureIgnoreCase))
                    {
                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.RegistrarModule, Constant.NodeRegistrar, Constant.RegisterLabel, v.Name, v.JobID.ToString(Constant.GuidFormat), v.ConnectionId, connectionId);
                        });
                    }

                    return node;
                });

                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.RegistrarModule, Constant.NodeRegistrar, connectionId, name, jobId.ToString(Constant.GuidFormat), Constant.RegisterComplete);
                });

                // Runs after the dictionary update, so an exception from the action makes
                // RegisterNode return false even though the node stays registered.
                if (Monitor.NotifyOnJobEnterAction != null) Monitor.NotifyOnJobEnterAction(name);
            }
            catch (Exception e)
            {
                result = false;
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.RegistrarModule, Constant.NodeRegistrar, Constant.RegisterFailed, e.Message);
            }

            return result;
        }

        /// <summary>
        /// Removes the caller's node only if it is still the one stored for the name. Anything
        /// else, including an unknown name, is logged as a failed-unregister warning.
        /// </summary>
        internal static void UnregisterNode(this HubCallerContext context)
        {
            try
            {
                var name = context.Headers[Constant.Label];
                var jobId = new Guid(context.Headers[Constant.CurrentJobLabel]);
                var connectionId = context.ConnectionId;

                // The collection Remove matches key and value together, and ExecutiveNode has no
                // Equals override, so it removes only this exact instance even if another
                // registration replaced it after TryGetValue.
                ExecutiveNode node = null;
                // Removal happens only when the stored node belongs to this connection, so an old
                // connection closing after a re-register under the same name leaves the newer node.
                if (_executiveNodes.TryGetValue(name, out node) &&
                    string.Equals(node.ConnectionId, connectionId, StringComparison.InvariantCultureIgnoreCase) &&
                    ((ICollection<KeyValuePair<string, ExecutiveNode>>)_executiveNodes).Remove(new KeyValuePair<string, ExecutiveNode>(name, node)))
                {
                    LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.RegistrarModule, Constant.UnregisterLabel, connectionId, node.Name, jobId.ToString(Constant.GuidFormat), Constant.UnregisterComplete);
                    if (Monitor.NotifyOnJobExitAction != null) Monitor.NotifyOnJobExitAction(name);
                }
                else
                {
                    LogService.ActiveLogWriter.WriteWarning(System.Guid.Empty, Constant.RegistrarModule, Constant.UnregisterLabel, connectionId, name, jobId.ToString(Constant.GuidFormat), Constant.UnregisterFailed);
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.DisposeLabel, Constant.UnregisterLabel, context.ConnectionId, e.Message);
            }
        }

        /// <summary>
        /// Returns null with a warning when the name is not registered, so callers must check for
        /// null.
        /// </summary>
        internal static ExecutiveNode GetExecutiveNode(string name)
        {
            ExecutiveNode node = null;
            if (!_executiveNodes.TryGetValue(name, out node))
            {
                LogService.ActiveLogWriter.WriteWarning(System.Guid.Empty, Constant.RegistrarModule, Constant.ExecutiveNodeLookup, name, Constant.CannotGenerateWarning);
            }

            return node;
        }

        #endregion Extension Methods
    }
}
