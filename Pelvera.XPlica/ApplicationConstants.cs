namespace Pelvera.XPlica
{
    /// <summary>Names the SharePoint wizard's dialogs show.</summary>
    public static class ApplicationConstants
    {
        /// <summary>The running program's name, the title of its prompts.</summary>
        public static string ApplicationName => System.Reflection.Assembly.GetEntryAssembly()?.GetName().Name ?? string.Empty;
    }
}
