namespace Pelvera.XPlica
{
    /// <summary>Names the SharePoint wizard pages compare with.</summary>
    public static class Utilities
    {
        /// <summary>Task type names.</summary>
        public static class Name
        {
            /// <summary>The job list's file-share import task type.</summary>
            public const string ImportTask = "Dockit.Import";
        }
    }
}
