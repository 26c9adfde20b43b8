namespace Pelvera.Dockit
{
    /// <summary>
    /// The application's strings. Their table is hidden and absent here: each accessor is declared
    /// for its callers and answers an empty string.
    /// </summary>
    internal static class StringTable
    {
        internal static string ShutdownProcessFileName() => string.Empty;
        internal static string ShutdownProcessArguments() => string.Empty;
        internal static string LaunchErrorPrefix() => string.Empty;
        internal static string LaunchErrorSuffix() => string.Empty;
        internal static string MessageTitle() => string.Empty;
        internal static string FallbackProcessFileName() => string.Empty;
        internal static string FallbackProcessArguments() => string.Empty;
        internal static string GatewayObjectName() => string.Empty;
        internal static string DataRetrieveErrorSeparator() => string.Empty;
        internal static string AlreadyRunningMessage() => string.Empty;
        internal static string DefaultProductName() => string.Empty;
        internal static string ProductProcessName() => string.Empty;
        internal static string DefaultProductVersion() => string.Empty;
        internal static string ErrorSignalName() => string.Empty;
        internal static string SecondaryProcessName() => string.Empty;
        internal static string LogSource() => string.Empty;
        internal static string InstanceCheckContext() => string.Empty;
        internal static string ThreadExceptionMessage() => string.Empty;
        internal static string ThreadExceptionContext() => string.Empty;
        internal static string UnhandledExceptionMessage() => string.Empty;
        internal static string UnhandledExceptionContext() => string.Empty;
    }
}
