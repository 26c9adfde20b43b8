using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The source name the explorer's log entries carry.</summary>
    internal static class ModuleInfo
    {
        internal static string ProjectName => typeof(ModuleInfo).Assembly.GetName().Name;
    }

    /// <summary>Names the calling method for a log entry.</summary>
    internal static class MethodHelper
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static string GetFullyQualifiedName()
        {
            var method = new StackFrame(1).GetMethod();
            return method == null ? string.Empty : method.DeclaringType?.FullName + "." + method.Name;
        }
    }
}
