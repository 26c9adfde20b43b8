using System;
using System.IO;
using System.Text;

namespace Pelvera.Windows.Application.Logging
{
    /// <summary>How the error log file is named: one file, or one file a day.</summary>
    public enum LogFileType
    {
        Text,
        DailyBasis
    }

    /// <summary>The product's error log, opened once at start-up and reached through <see cref="ErrorLog.ActiveErrorLogWriter"/>.</summary>
    public interface IErrorLogWriter
    {
        string ProductName { get; set; }
        string ProductLongName { get; set; }
        string ProductVersion { get; set; }
        string GatewaySignalName { get; set; }
        bool EnableSignaling { get; set; }
        /// <summary>The folder the log file is written to; it is created when set.</summary>
        string ErrorLogPath { get; set; }
        /// <summary>The full path of the log file in <see cref="ErrorLogPath"/>.</summary>
        string ErrorLogFile { get; }
        void WriteToLog(string source, string context, params object[] details);
    }

    public static class ErrorLogWriterExtensions
    {
        /// <summary>Logs under the full name of the class that failed.</summary>
        public static void WriteToLog(this IErrorLogWriter writer, Type source, string context, params object[] details)
        {
            writer.WriteToLog(source.FullName, context, details);
        }
    }

    public class FileOpenFailedException : Exception
    {
        public FileOpenFailedException(string message, Exception innerException) : base(message, innerException) { }
    }

    public class HeaderCheckingFailedException : Exception
    {
        public HeaderCheckingFailedException(string message, Exception innerException) : base(message, innerException) { }
    }

    /// <summary>
    /// Creates the product's error log writer. The last writer created is the active one, which
    /// every part writes to.
    /// </summary>
    public class ErrorLog
    {
        /// <summary>The kinds of work an error log entry is about, written as its context.</summary>
        public static class ErrorLogQueryType
        {
            public const string Operation = "Operation";
        }

        public static IErrorLogWriter ActiveErrorLogWriter { get; private set; }

        public static IErrorLogWriter CreateErrorLogWriter()
        {
            return CreateErrorLogWriter(LogFileType.Text);
        }

        public static IErrorLogWriter CreateErrorLogWriter(LogFileType logFileType)
        {
            ActiveErrorLogWriter = new TextErrorLogWriter(logFileType);
            return ActiveErrorLogWriter;
        }

        public static void CloseErrorLogWriter(IErrorLogWriter writer)
        {
            if (writer != null && ReferenceEquals(writer, ActiveErrorLogWriter))
            {
                ActiveErrorLogWriter = null;
            }
        }

        sealed class TextErrorLogWriter : IErrorLogWriter
        {
            const string LOG_FILE_NAME = "ErrorLog";
            const string LOG_ENTRY_FORMAT = "{0:yyyy-MM-dd HH:mm:ss}\t{1}\t{2}\t{3}";
            const string LOG_HEADER_FORMAT = "{0} {1}";

            readonly LogFileType _logFileType;
            readonly object _syncLock = new object();
            string _errorLogPath;

            internal TextErrorLogWriter(LogFileType logFileType)
            {
                _logFileType = logFileType;
                _errorLogPath = AppDomain.CurrentDomain.BaseDirectory;
            }

            public string ProductName { get; set; }
            public string ProductLongName { get; set; }
            public string ProductVersion { get; set; }
            public string GatewaySignalName { get; set; }
            public bool EnableSignaling { get; set; }

            public string ErrorLogPath
            {
                get { return _errorLogPath; }
                set
                {
                    try
                    {
                        Directory.CreateDirectory(value);
                    }
                    catch (Exception ex)
                    {
                        throw new FileOpenFailedException(ex.Message, ex);
                    }
                    _errorLogPath = value;
                }
            }

            public string ErrorLogFile
            {
                get
                {
                    // One file for the product, or with a daily log one file a day.
                    string name = ProductName + LOG_FILE_NAME;
                    if (_logFileType == LogFileType.DailyBasis) { name += DateTime.Today.ToString("_yyyyMMdd"); }
                    return Path.Combine(_errorLogPath, name + ".log");
                }
            }

            public void WriteToLog(string source, string context, params object[] details)
            {
                var message = new StringBuilder(context);
                if (details != null)
                {
                    foreach (object detail in details)
                    {
                        message.Append(' ').Append(detail);
                    }
                }
                lock (_syncLock)
                {
                    string file = ErrorLogFile;
                    bool isNew = !File.Exists(file);
                    using (var writer = new StreamWriter(file, true, Encoding.UTF8))
                    {
                        // A new file starts with the product's name and version.
                        if (isNew)
                        {
                            writer.WriteLine(LOG_HEADER_FORMAT, ProductLongName ?? ProductName, ProductVersion);
                        }
                        writer.WriteLine(LOG_ENTRY_FORMAT, DateTime.Now, source, ProductName, message);
                    }
                }
            }
        }
    }
}
