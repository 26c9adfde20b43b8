using System;
using System.Linq;
using System.Reflection;

using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Utilities
{
    public static class LogWriterMethodExtension
    {
        /// <summary>An error of a method, logged under its class and name.</summary>
        public static void WriteError(this ILogWriter writer, Guid correlationId, MethodBase method, string message, params string[] messages)
        {
            writer.WriteError(correlationId, method.DeclaringType?.Name ?? string.Empty, method.Name, new[] { message }.Concat(messages).ToArray());
        }

        /// <summary>A line of a method, logged under its class and name.</summary>
        public static void WriteLine(this ILogWriter writer, Guid correlationId, MethodBase method, string message, params string[] messages)
        {
            writer.WriteLine(correlationId, method.DeclaringType?.Name ?? string.Empty, method.Name, new[] { message }.Concat(messages).ToArray());
        }
    }
}
