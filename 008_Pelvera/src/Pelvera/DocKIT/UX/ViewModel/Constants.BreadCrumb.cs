namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The file share breadcrumb's names and paths.</summary>
    internal static partial class Constants
    {
        internal const string THIS_PC = "This PC";
        // The shell's name of this computer, which lists the drives.
        internal const string COMPUTER_PATH = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}";
        internal const string EXPAND = "Expand";
        internal const string COLLAPSE = "Collapse";
        internal const string DOUBLE_BACKWARD_SLASH = @"\\";
        internal const string NETWORK = "Network";
        internal const string NETWORK_ADDRESS = @"\\";
    }
}
