namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    /// <summary>
    /// Names and texts of the planner's progress hub: its address, hub and method names, the
    /// headers and query values a job registers with, and its log texts.
    /// </summary>
    internal static class Constant
    {
        // Address, hub and methods
        internal const string SignalRConnectionString = "http://localhost:{0}/{1}/";
        internal const string SignalRService = "signalr";
        internal const string HubFileNameFormat = "{0}.hub";
        internal const string MasterComm = "DocKITPlannerHub";
        internal const string StatusMessage = "ReportStatistics";
        internal const string WarningMessage = "ReportProgress";
        internal const string HubResponseMethod = "notifyConnection";
        internal const string CancelJobMethod = "CancelJob";
        internal const string CancelFileMethod = "CancelFile";
        internal const string QueryStringNodeKey = "node";
        internal const string QueryStringJobKey = "job";
        internal const string QueryStringJobValue = "Planner";
        internal const string Label = "X-Node-Name";
        internal const string CurrentJobLabel = "X-Job-Id";
        internal const string GuidFormat = "D";
        internal const string UserSidGenericLabel = "AllUsers";

        // Log categories and sources
        internal const string ErrorCategory = "Planner";
        internal const string ErrorCategoryEx = "Planner notification";
        internal const string CommunicationModule = "Communication";
        internal const string NotificationModule = "Job enter";
        internal const string ExitNotificationModule = "Job exit";
        internal const string RegistrarModule = "Registrar";
        internal const string TopologyModule = "Topology";
        internal const string FileWatcher = "Hub file watcher";
        internal const string FileSystemWatcher = "File system watcher";
        internal const string ExecutiveNode = "Executive node";
        internal const string ExecutiveNodeLookup = "Executive node lookup";
        internal const string NodeRegistrar = "Node registrar";
        internal const string StopNode = "Stop node";
        internal const string DisposeNode = "Dispose node";
        internal const string DisposeLabel = "Dispose";
        internal const string RegisterLabel = "Register";
        internal const string UnregisterLabel = "Unregister";
        internal const string TopologyCreate = "Create";
        internal const string TopologyDelete = "Delete";
        internal const string TopologyCreateHubFile = "Create hub file";
        internal const string TopologyDeleteHubFile = "Delete hub file";
        internal const string BoundaryFilePath = "Hub file";

        // Log texts
        internal const string HubInvocationMessage = "Connecting to hub {0} at {1}";
        internal const string ConnectionInfoMessage = "Connected to hub {0} at {1} as {2}";
        internal const string HubCleanMessage = "Disconnected from hub {0} at {1}";
        internal const string HubServerStartMessage = "Hub listening";
        internal const string HubServerStopMessage = "Hub stopped";
        internal const string PortBindMessage = "{0} cannot listen on port {1}; another program may be using it.";
        internal const string DiscrepancyInprocessNameMessage = "The request names job {0}, not this one.";
        internal const string MessageFromCancelCommandWithProcessNull = "No job is running to cancel.";
        internal const string EmptyUniqueFileIDAttribute = "The request names no file id.";
        internal const string EmptySourceFilePathAttribute = "The request names no source file.";
        internal const string FileNotificationChanged = "Hub file changed";
        internal const string FileNotificationAttached = "Watching the hub file";
        internal const string FileNotificationDisabled = "Stopped watching the hub file";
        internal const string ExecutiveNodeRegisterEnter = "Job registered";
        internal const string ExecutiveNodeUnRegisterEnter = "Job unregistered";
        internal const string RegisterComplete = "Registered";
        internal const string RegisterFailed = "Registration failed";
        internal const string UnregisterComplete = "Unregistered";
        internal const string UnregisterFailed = "No such job to unregister";
        internal const string CannotGenerateWarning = "No job of that name is registered.";
        internal const string DeduceUserSidException = "The user's security id could not be read";
    }
}
