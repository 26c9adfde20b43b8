/*
 * Keeps one process-wide text log writer and a switchable diagnostic tracer as static state.
 * CreateLogWriter must run before any logging and cannot run again until CloseLogWriter clears the
 * writer. It builds a TextLogWriter, which writes the header lines and then appends formatted
 * entries under a lock, moving to a new time-stamped file once its running size reaches 25 MB.
 * Trace runs its delegate only while IsVerboseEnabled is true, and both creating and closing the
 * writer turn verbose tracing off.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;

namespace Pelvera.DocKIT.Core.Logging
{
    public sealed partial class LogService
    {
        /// <summary>
        /// Returns null before CreateLogWriter and after CloseLogWriter, so callers must check it
        /// before writing.
        /// </summary>
        public static ILogWriter ActiveLogWriter
        {
            get { return _logWriter; }
        }

        /// <summary>
        /// The action runs only under the verbose writer, so any work inside it, such as building
        /// messages, is skipped while verbose tracing is off.
        /// </summary>
        public static void Trace(Action action)
        {
            _verboseWriter.Trace(action);
        }

        /// <summary>
        /// True only while the verbose implementation is installed; every set replaces the writer
        /// instance, even when the value does not change.
        /// </summary>
        public static bool IsVerboseEnabled
        {
            get { return _verboseWriter is VerboseDiagLogWriter; }
            set
            {
                if (value)
                {
                    _verboseWriter = new VerboseDiagLogWriter();
                }
                else
                {
                    _verboseWriter = new DefaultDiagLogWriter();
                }
            }
        }

        /// <summary>
        /// A second call throws instead of replacing the writer; if the TextLogWriter constructor
        /// throws, _logWriter stays null and a later call can try again.
        /// </summary>
        public static void CreateLogWriter(string path, string name, IReadOnlyDictionary<string, string> logHeaders)
        {
            if (_logWriter != null) { throw new ApplicationException("Log Writer already initialized."); }

            _logWriter = new TextLogWriter(path, name, logHeaders);
            IsVerboseEnabled = false;
        }

        /// <summary>
        /// With no writer present this does nothing, and verbose tracing keeps its current setting.
        /// </summary>
        public static void CloseLogWriter()
        {
            if (_logWriter != null)
            {
                _logWriter.Dispose();
                _logWriter = null;
                _verboseWriter = new DefaultDiagLogWriter();
            }
        }

        static IDiagLogWriter _verboseWriter = new DefaultDiagLogWriter();
        static ILogWriter _logWriter = null;

        #region Diag Writer Implementations

        sealed class DefaultDiagLogWriter : IDiagLogWriter
        {
            public void Trace(Action action)
            {
            }
        }

        sealed class VerboseDiagLogWriter : IDiagLogWriter
        {
            public void Trace(Action action)
            {
                if (action != null) { action(); }
            }
        }

        #endregion

        #region Text Log Writer Implementation

        sealed partial class TextLogWriter : ILogWriter
        {
            private readonly string _logPath;
            private readonly string _logName;
            private readonly IReadOnlyDictionary<string, string> _logHeaders;

            private object _threadSyncLocker = new object();
            private string _logStamp;
            private string _logFilePath;
            private FileStream _logStream;
            private StreamWriter _logWriter;
            /// <summary>
            /// Running count of characters written as entries since the current file opened; header
            /// lines are not included.
            /// </summary>
            private long _logFileSize;
            private long _maxLogFileSize = 25 * 1024 * 1024; // 25 MB
            private StringBuilder _builder;

            /// <summary>
            /// Opens the base file at once, so construction throws if path\name.log already exists.
            /// </summary>
            internal TextLogWriter(string path, string name, IReadOnlyDictionary<string, string> logHeaders)
            {
                _logPath = path;
                _logName = name;
                _logHeaders = logHeaders;
                _builder = new StringBuilder(1024);
                Open(false);
            }

            public string LogFilePath { get { return _logFilePath; } }

            /// <summary>
            /// The messages are joined into one entry with TEXT_LOG_LINE_BREAK; once the writer is
            /// closed, for example after Dispose or a failed rollover, entries are silently
            /// dropped.
            /// </summary>
            public void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages)
            {
                lock (_threadSyncLocker)
                {
                    if (_logWriter != null)
                    {
                        WriteToFile(correlationId, TEXT_INFO_LOG_TYPE, moduleName, methodName, string.Join(TEXT_LOG_LINE_BREAK, messages));
                    }
                }
            }            

            public void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages)
            {
                lock (_threadSyncLocker)
                {
                    if (_logWriter != null)
                    {
                        WriteToFile(correlationId, TEXT_ERROR_LOG_TYPE, moduleName, methodName, string.Join(TEXT_LOG_LINE_BREAK, messages));
                    }
                }
            }

            public void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages)
            {
                lock (_threadSyncLocker)
                {
                    if (_logWriter != null)
                    {
                        WriteToFile(correlationId, TEXT_WARNING_LOG_TYPE, moduleName, methodName, string.Join(TEXT_LOG_LINE_BREAK, messages));
                    }
                }
            }

            public void Dispose()
            {
                lock (_threadSyncLocker) { Close(); }
            }

            /// <summary>
            /// With rollOver false the file is path\name.log; with true, name is followed by an
            /// underscore and a year-to-millisecond stamp. An open stream or an existing file
            /// closes the writer and throws instead of overwriting.
            /// </summary>
            private void Open(bool rollOver)
            {
                _logStamp = DateTime.Now.ToString("yyMMddHHmmssfff");
                _logFilePath = rollOver
                    ? string.Format("{0}\\{1}_{2}.log", _logPath, _logName, _logStamp)
                    : string.Format("{0}\\{1}.log", _logPath, _logName);

                if (_logStream == null && !File.Exists(_logFilePath))
                {
                    _logStream = new FileStream(_logFilePath, FileMode.CreateNew, FileAccess.Write, FileShare.Read);
                    // Encoding.Unicode writes UTF-16, two bytes per character for most text.
                    _logWriter = new StreamWriter(_logStream, Encoding.Unicode);
                    _logFileSize = 0;
                    WriteHeaders();
                }
                else
                {
                    Close();
                    throw new ApplicationException("Writer already opened to file.");
                }
            }

            /// <summary>
            /// Writes one formatted line per header, then a blank line, and flushes so the headers
            /// reach disk before the first entry.
            /// </summary>
            private void WriteHeaders()
            {
                if (_logWriter != null)
                {
                    foreach (var header in _logHeaders)
                    {
                        _logWriter.WriteLine(string.Format(TEXT_LOG_HEADER_FORMAT, header.Key, header.Value));
                    }

                    _logWriter.WriteLine("");
                    _logWriter.Flush();
                }
            }

            private void Close()
            {
                if (_logWriter != null) { _logWriter.Close(); _logWriter.Dispose(); _logWriter = null; }
                if (_logStream != null) { _logStream.Close(); _logStream.Dispose(); _logStream = null; }
            }

            /// <summary>
            /// The shared builder is formatted, written, then emptied with Remove, so it holds one
            /// entry at a time; this depends on callers holding _threadSyncLocker.
            /// </summary>
            private void WriteToFile(Guid correlationId, string logType, string moduleName, string methodName, string message)
            {
                _builder.AppendFormat(TEXT_LOG_FORMAT, DateTime.Now, correlationId.ToString(), logType, moduleName, methodName, message);
                var length = _builder.Length;
                _logFileSize += length;
                _logWriter.WriteLine(_builder.ToString());
                _logWriter.Flush();
                _builder.Remove(0, length);

                // The size check runs after the write, so the entry that crosses the limit stays
                // in the old file.
                CreateNewLogFileIfSizeExceeded();
            }

            /// <summary>
            /// With the 25 MB limit of 26,214,400, the file rolls on the first write that brings
            /// the total to or past that value; Open then resets the count to zero.
            /// </summary>
            private void CreateNewLogFileIfSizeExceeded()
            {
                if (_logFileSize >= _maxLogFileSize)
                {
                    Close();
                    Open(true);
                }
            }
        }

        #endregion
    }
}
