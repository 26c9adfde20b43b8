namespace Pelvera.Dockit.Resources
{
    /// <summary>The job scheduler's id and handle, hidden strings of the resources: not decoded.</summary>
    internal static partial class Management
    {
        internal static string JOBSCHEDULERID => string.Empty;
        internal static string JOBSCHEDULERHANDLE => string.Empty;
    }
}
