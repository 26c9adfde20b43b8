namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The log's event names of the connection screens.</summary>
    internal static partial class Constants
    {
        internal static class ErrorEvents
        {
            internal const string ErrorEventWorkspace = "Workspace";
        }
    }

    /// <summary>What the log says when an explorer could not be built after connecting.</summary>
    internal static class ErrorCodes
    {
        internal const string ErrorCreateClientExplorer = "The SharePoint Online explorer could not be created";
        internal const string ErrorCreateSPOExplorer = "The site's explorer could not be created";
        internal const string ErrorCreateWorkspaceExplorer = "The on-premises explorer could not be created";
    }
}
