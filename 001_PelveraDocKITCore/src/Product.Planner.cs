using System.Reflection;

namespace Pelvera.DocKIT.Core
{
    public static partial class Product
    {
        /// <summary>The running program's title, the category the planner's pages log under.</summary>
        public static string AssemblyTitle
        {
            get { return Assembly.GetEntryAssembly()?.GetCustomAttribute<AssemblyTitleAttribute>()?.Title ?? string.Empty; }
        }

        /// <summary>The name the file share planner's export file starts with.</summary>
        public const string DKFSAgentBrowserName = "DocKIT File Share Agent";
    }
}
