namespace Pelvera.Dockit.Resources
{
    /// <summary>Application texts used by the licence checks.</summary>
    internal static class APPINFO
    {
        internal const string APPLICATIONNAME = "DockIT Migrator";
        internal const string PRODUCTSTARTDATE = "Not available";
        internal const string PRODUCTENDDATE = "Not available";
    }

    /// <summary>Names of the licence key files and the agent processes.</summary>
    internal static partial class Management
    {
        internal const string EVALPUBKEYFILE = "EvalPublicKey.xml";
        internal const string EVALPRIVATEKEYFILE = "EvalPrivateKey.xml";
        internal const string REMOTOREXECUTIONAGENTNAME = "RemoteExecutionAgent";
        internal const string REPORTINGAGENTNAME = "ReportingAgent";
    }

    /// <summary>Texts of the evaluation period messages.</summary>
    internal static class License
    {
        internal const string PRODUCTPERIOD = "This is a ";
        internal const string DAYS = " days evaluation copy of ";
        internal const string FREETRIAL = ".";
        internal const string FREEPERIOD = "Evaluation day ";
        internal const string DAYSOUTOF = " out of ";
        internal const string DAYSFREETRIAL = " days.";
    }

    /// <summary>Messages shown to the user.</summary>
    internal static class Message
    {
        internal const string ProductIntegrityLost = "The licence information could not be verified. Please reinstall ";
    }

    /// <summary>Error log source and location names.</summary>
    internal static class ErrorLog
    {
        internal const string DisplayName = "EvalChecker";
        internal const string in_EvalChecker_Activate = "Activate";
        internal const string in_EvalChecker_CheckEval = "CheckEval";
        internal const string in_EvalChecker_CopyDirectoryRecursively = "CopyDirectoryRecursively";
        internal const string in_EvalChecker_CopyDirectoryRecursively_ChildDirExists = "CopyDirectoryRecursively: child folder exists";
        internal const string in_EvalChecker_CopyDirectoryRecursively_CopyChildDir = "CopyDirectoryRecursively: copy child folder";
        internal const string in_EvalChecker_CopyDirectoryRecursively_CopyFile = "CopyDirectoryRecursively: copy file";
        internal const string in_EvalChecker_CopyDirectoryRecursively_DirNotEmpty = "CopyDirectoryRecursively: folder not empty";
        internal const string in_EvalChecker_CopyDirectoryRecursively_MoveFile = "CopyDirectoryRecursively: move file";
        internal const string in_EvalChecker_CopyDirectoryRecursively_OpFailed = "CopyDirectoryRecursively: operation failed";
        internal const string in_EvalChecker_EnsureApplicationInstanceRunning = "EnsureApplicationInstanceRunning";
        internal const string in_EvalChecker_OnAppDataFolderChange = "OnAppDataFolderChange";
        internal const string in_EvalChecker_OnAppDataFolderChange_ErrLog = "OnAppDataFolderChange: error log";
    }
}
