/*
 * Keeps a process-wide, thread-safe map from node name, read from a request header, to the
 * ExecutiveNode that last registered under that name. IsNode checks two query-string values for
 * hub callers. RegisterNode builds a node from the headers and connection id, replaces any entry
 * with the same name, and then calls Monitor's enter action. UnregisterNode removes an entry only
 * while it still belongs to the calling connection, and then calls the exit action. Register and
 * unregister catch their own exceptions and log them, so callers see a failure only through
 * RegisterNode's return value or the log.
 */
using Microsoft.AspNet.SignalR.Hubs;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Orchestration
{
    public static class NodeRegistrar
    {
        /// <summary>
        /// Keys use the default ordinal, case-sensitive string comparer, while connection ids are
        /// compared case-insensitively below.
        /// </summary>
        private static ConcurrentDictionary<string, ExecutiveNode> registeredNodes = new ConcurrentDictionary<string, ExecutiveNode>();

        /// <summary>
        /// Determines whether [is executive node] [the specified context].
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns>
        ///   <c>true</c> if [is executive node] [the specified context]; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsNode(this HubCallerContext context)
        {
            string agentHeaderKey = context.QueryString[ata.µε()];
            string agentHeaderValue = context.QueryString[ata.µζ()];
            // string.Equals here is ordinal and case-sensitive, and a missing query-string key
            // yields null.
            return (string.Equals(agentHeaderKey, ata.ksz()) && string.Equals(agentHeaderValue, ata.hyd()));
        }

        /// <summary>
        /// Determines whether this instance is registered.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns>
        ///   <c>true</c> if the specified context is registered; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsRegistered(this HubCallerContext context)
        {
            string nodeName = context.Headers[ata.г()];
            string connectionId = context.ConnectionId;
            ExecutiveNode node = null;
            // A node counts as registered only when the stored entry for its name belongs to this
            // same connection, so an entry left by an earlier connection with the same name
            // returns false. The name header must be present, because TryGetValue throws
            // ArgumentNullException on a null key.
            return registeredNodes.TryGetValue(nodeName, out node) && string.Equals(node.ConnectionId, connectionId, StringComparison.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// Registers the node.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns><c>true</c>, if node is registered successfully, otherwise <c>false</c></returns>
        public static bool RegisterNode(this HubCallerContext context)
        {
            bool success = true;
            try
            {
                string name = context.Headers[ata.г()];
                // The job id header must parse as a Guid; a missing or malformed header throws
                // here and lands in the catch, so nothing is stored and the method returns false.
                Guid jobId = new Guid(context.Headers[ata.lvp()]);
                string connectionId = context.ConnectionId;
                ExecutiveNode executiveNode = new ExecutiveNode(name, jobId, connectionId);

                // The new node is inserted, or it replaces the existing one, so the latest
                // registration wins. The update delegate only adds a log entry when the connection
                // differs, and ConcurrentDictionary may run that delegate more than once under
                // contention.
                registeredNodes.AddOrUpdate(
                    name, 
                    executiveNode, 
                    (n, v) =>
                    {
                        if (!string.Equals(connectionId, v.ConnectionId, StringComparison.InvariantCultureIgnoreCase))
                        {
                            LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.ksr(), ata.kss(), new string[] { ata.kst(), v.Name, v.JobID.ToString(ata.ў()), v.ConnectionId, connectionId }));
                        }
                        return executiveNode;
                    });

                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.ksr(), ata.kss(), new string[] { connectionId, name, jobId.ToString(ata.ў()), ata.ksu() }));

                // The enter action runs after the map is updated, so a handler calling
                // GetExecutiveNode with this name finds the new node.
                if (Monitor.NotifyOnJobEnterAction != null)
                {
                    Monitor.NotifyOnJobEnterAction(name);
                }
            }
            catch (Exception ex)
            {
                success = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksr(), ata.kss(), new string[] { ata.µδ(), ex.Message });
            }

            return success;
        }

        /// <summary>
        /// Unregisters the node.
        /// </summary>
        /// <param name="context">The context.</param>
        public static void UnregisterNode(this HubCallerContext context)
        {
            try
            {
                string name = context.Headers[ata.г()];
                Guid jobId = new Guid(context.Headers[ata.lvp()]);
                string connectionId = context.ConnectionId;
                // The ICollection Remove deletes the key only while it still maps to a value equal
                // to the one just read, so a node re-registered between the lookup and the removal
                // is kept.
                ExecutiveNode executiveNode = null;
                // Only the node of this connection is removed, so an old connection closing after a
                // re-register under the same name leaves the newer node.
                if (registeredNodes.TryGetValue(name, out executiveNode) &&
                    string.Equals(executiveNode.ConnectionId, connectionId, StringComparison.InvariantCultureIgnoreCase) &&
                    ((ICollection<KeyValuePair<string, ExecutiveNode>>)registeredNodes).Remove(new KeyValuePair<string, ExecutiveNode>(name, executiveNode)))
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.ksr(), ata.µΰ(), new string[] { connectionId, executiveNode.Name, jobId.ToString(ata.ў()), ata.µα() });

                    if (Monitor.NotifyOnJobExitAction != null)
                    {
                        Monitor.NotifyOnJobExitAction(name);
                    }
                }
                else
                {
                    // Reached when the name is absent, is owned by another connection, or changed
                    // before the removal; no exit action runs.
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ata.ksr(), ata.µΰ(), new string[] { connectionId, name, jobId.ToString(ata.ў()), ata.µβ() });
                }
            }
            catch (Exception ex)
            {
                // A malformed job id header or a null name throws before any removal, so the node
                // stays in the map.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.µγ(), ata.µΰ(), new string[] { context.ConnectionId, ex.Message });
            }
        }

        /// <summary>
        /// Gets the executive node.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns>ExecutiveNode.</returns>
        public static ExecutiveNode GetExecutiveNode(string name)
        {
            ExecutiveNode node = null;
            if (!registeredNodes.TryGetValue(name, out node))
            {
                // Unknown names log a warning and return null, so callers must check the result.
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ata.ksr(), ata.µή(), new string[] { name, ata.µί() });
            }
            return node;
        }
    }
}
