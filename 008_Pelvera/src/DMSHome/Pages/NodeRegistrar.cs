/*
 * Keeps one shared, thread-safe table of named nodes, keyed by a name read from a request header,
 * each entry holding the caller's connection id. The HubCallerContext extension methods tell node
 * callers apart by two query-string values, record or replace a caller's entry, and check whether
 * the calling connection is the one on record for its name. GetExecutiveNode looks a node up by
 * name for code that needs its hub client. Registration always stores Guid.Empty as the job id.
 */
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using System;
using System.Collections.Concurrent;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;
using HiddenStrings;
namespace DMSHome.Pages
{
    /// <summary>
    /// This manages the nodes to track them.
    /// </summary>
    public static class NodeRegistrar
    {
        /// <summary>
        /// The _registry.
        /// </summary>
        private static ConcurrentDictionary<string, ExecutiveNode> _registry =
           new ConcurrentDictionary<string, ExecutiveNode>();

        /// <summary>
        /// Determines whether the <paramref name="context"/> is a node.
        /// </summary>
        /// <param name="context">The context.</param>
        public static Boolean IsNode(this HubCallerContext context)
        {
            // A caller counts as a node only when both query-string values match exactly (ordinal,
            // case-sensitive); a missing key gives null, which fails the match.
            string type = context.QueryString[bcv.tpy()];
            string role = context.QueryString[bcv.tpz()];
            return String.Equals(type, bcv.tqa()) && String.Equals(role, bcv.tqb());
        }

        /// <summary>
        /// Determines whether the specified context has registered.
        /// </summary>
        /// <param name="context">The context.</param>
        public static Boolean IsRegistered(this HubCallerContext context)
        {
            string name = context.Headers[bcv.ouf()];
            string id = context.ConnectionId;
            ExecutiveNode executiveNode;
            // A missing name header gives a null key, and ConcurrentDictionary.TryGetValue throws
            // ArgumentNullException for it; nothing in this method catches it.
            if (_registry.TryGetValue(name, out executiveNode))
            {
                // Each name holds one entry, and RegisterNode replaces it. So only the connection
                // that registered that name last gets true here; an earlier connection using the
                // same name gets false.
                return String.Equals(executiveNode.ConnectionId, id, StringComparison.InvariantCultureIgnoreCase);
            }
            return false;
        }

        /// <summary>
        /// Registers the node to track on the registry table.
        /// </summary>
        /// <param name="context">The context.</param>
        public static Boolean RegisterNode(this HubCallerContext context)
        {
            var registered = true;
            try
            {
                var name = context.Headers[bcv.ouf()];
                // The job id is not read at registration, so every registered node starts with
                // Guid.Empty.
                var jobID = Guid.Empty;
                var connectionId = context.ConnectionId;
                var executiveNode = new ExecutiveNode(name, jobID, connectionId);

                // A new name is added as is. For an existing name the update delegate returns the
                // new node, so the latest registration wins. Under contention ConcurrentDictionary
                // may call the delegate more than once, so the trace can repeat.
                _registry.AddOrUpdate(name, executiveNode, (_, value) =>
                {
                    // The trace is written only when the name is taken over by a different
                    // connection id, and it records both the old and new ids.
                    if (!String.Equals(connectionId, value.ConnectionId, StringComparison.InvariantCultureIgnoreCase))
                    {
                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, bcv.pwi(), bcv.pwj(), bcv.pwk(), value.Name, value.JobID.ToString(bcv.pwl()), value.ConnectionId, connectionId));
                    }
                    return executiveNode;
                });
            }
            catch (Exception ex)
            {
                // Any failure, such as a null name key, is logged and reported as false instead of
                // being thrown to the hub method.
                registered = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bcv.pwi(), bcv.pwj(), bcv.tpx(), ex.Message);
            }
            return registered;
        }

        /// <summary>
        /// Unregisters the node from the registry table.
        /// </summary>
        /// <param name="context">The context.</param>
        public static void UnregisterNode(this HubCallerContext context)
        {
            try
            {
                var name = context.Headers[bcv.ouf()];
                var jobID = new Guid(context.Headers[bcv.tpu()]);
                var connectionId = context.ConnectionId;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bcv.tpv(), bcv.tpw(), context.ConnectionId, ex.Message);
            }
        }

        /// <summary>
        /// Gets the executive node.
        /// </summary>
        /// <param name="name">The name.</param>
        public static ExecutiveNode GetExecutiveNode(string name)
        {
            ExecutiveNode executiveNode = null;

            // An unknown name is logged as a warning and returns null, so callers must check the
            // result before using Client.
            if (!_registry.TryGetValue(name, out executiveNode))
            {
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, bcv.pwi(), bcv.tps(), name, bcv.tpt());
            }

            return executiveNode;
        }
    }
}
