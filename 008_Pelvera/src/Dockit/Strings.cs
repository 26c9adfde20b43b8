namespace Dockit
{
    /// <summary>The job list's label texts.</summary>
    internal static class Strings
    {
        /// <summary>The group label of tasks that have no category.</summary>
        internal const string Uncategorized = "Uncategorized";
    }
}
