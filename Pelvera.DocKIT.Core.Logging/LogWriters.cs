using System;

namespace Pelvera.DocKIT.Core.Logging
{
    /// <summary>The log every part writes to through <see cref="LogService.ActiveLogWriter"/>.</summary>
    public interface ILogWriter : IDisposable
    {
        string LogFilePath { get; }
        void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages);
        void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages);
        void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages);
    }

    /// <summary>Runs trace actions only while verbose tracing is on.</summary>
    public interface IDiagLogWriter
    {
        void Trace(Action action);
    }

    public sealed partial class LogService
    {
        sealed partial class TextLogWriter
        {
            // Time, correlation id, type, module, method and message.
            const string TEXT_LOG_FORMAT = "{0:yyyy-MM-dd HH:mm:ss.fff}\t{1}\t{2}\t{3}\t{4}\t{5}";
            const string TEXT_LOG_HEADER_FORMAT = "{0}: {1}";
            const string TEXT_LOG_LINE_BREAK = "\r\n\t";
            const string TEXT_INFO_LOG_TYPE = "INFO";
            const string TEXT_ERROR_LOG_TYPE = "ERROR";
            const string TEXT_WARNING_LOG_TYPE = "WARNING";
        }
    }
}
