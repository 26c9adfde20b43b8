using System;

namespace Pelvera.DocKIT.Core.Logging
{
    /// <summary>The levels that callers pass to <see cref="LogWriterExtensions.Write"/>.</summary>
    public enum LogLevel
    {
        Trace,
        Information
    }

    /// <summary>
    /// Other names under which callers write to the active log. Each one writes through the
    /// writer's own WriteLine.
    /// </summary>
    public static class LogWriterExtensions
    {
        public static void WriteInfo(this ILogWriter writer, Guid correlationId, string moduleName, string methodName, params string[] messages)
        {
            writer.WriteLine(correlationId, moduleName, methodName, messages);
        }

        public static void WriteInformation(this ILogWriter writer, Guid correlationId, string moduleName, string methodName, params string[] messages)
        {
            writer.WriteLine(correlationId, moduleName, methodName, messages);
        }

        public static void WriteLog(this ILogWriter writer, Guid correlationId, string moduleName, string methodName, params string[] messages)
        {
            writer.WriteLine(correlationId, moduleName, methodName, messages);
        }

        /// <summary>A trace entry is written only while verbose tracing is on.</summary>
        public static void Write(this ILogWriter writer, LogLevel level, string message, params string[] messages)
        {
            if (level == LogLevel.Trace)
            {
                LogService.Trace(() => writer.WriteLine(Guid.Empty, level.ToString(), message, messages));
            }
            else
            {
                writer.WriteLine(Guid.Empty, level.ToString(), message, messages);
            }
        }
    }

    public sealed partial class LogService
    {
        /// <summary>Writes a trace message, made only while verbose tracing is on; true when it was written.</summary>
        public static bool Trace(Func<string> message)
        {
            bool written = false;
            Trace(() => { ActiveLogWriter?.WriteLine(Guid.Empty, TRACE_HEADER_MODULE, message()); written = true; });
            return written;
        }

        /// <summary>Writes a heading line into the active log; callers wrap it in Trace.</summary>
        public static void TraceHeader(string header)
        {
            if (_logWriter != null)
            {
                _logWriter.WriteLine(Guid.Empty, TRACE_HEADER_MODULE, header);
            }
        }

        const string TRACE_HEADER_MODULE = "TRACE";
    }
}
