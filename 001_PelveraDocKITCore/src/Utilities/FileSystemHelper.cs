using System;
using System.IO;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>Container agregation for all system directory and system file.</summary>
    public class FileSystemHelper
    {
        /// <summary>Gets the message applied to invalid names.</summary>
        public static string InvalidCharacterMessage
        {
            get { return Globals.String.InvalidCharacterMessage; }
        }

        /// <summary>Gets all invalid characters.</summary>
        public static char[] InvalidCharacters
        {
            // A new array is built on every read, so callers may modify it without affecting later
            // calls.
            get { return Globals.String.InvalidCharacters.ToCharArray(); }
        }

        /// <summary>Determines whether the name of a file is valid.</summary>
        /// <param name="name">The name of the file.</param>
        /// <returns>True if the file is valid; otherwise, False.</returns>
        public static bool IsValidName(string name)
        {
            // Throws on a null name; an empty name has no characters and so counts as valid.
            return name.IndexOfAny(InvalidCharacters) < 0;
        }

        /// <summary>Determines whether a file is a system file.</summary>
        /// <param name="file">The file info class instance.</param>
        /// <returns>True if the file is a system file; otherwise, false.</returns>
        public static bool IsSystemFile(FileInfo file)
        {
            var result = false;

            // Reading attributes can fail, for example when access is denied or the path is too
            // long; the failure is logged and the file is treated as not a system file.
            try
            {
                result = file.Attributes.HasFlag(FileAttributes.System);
            }
            catch (Exception ex)
            {
                // The message is written only when tracing is enabled, and the exception is never
                // rethrown.
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, Data.LogConstants.CoreUtilitiesCateogy, Data.LogMessages.FileSystemHelper_17, file.FullName, ex.Message);
                });
            }
            return result;
        }

        /// <summary>Determines whether the directory is a system directory.</summary>
        /// <param name="directory">The DirectoryInfo class instance.</param>
        /// <returns>True if the directory is a system directory; otherwise, false.</returns>
        public static bool IsSystemDirectory(DirectoryInfo directory)
        {
            var result = false;
            // Same rule as for files: an unreadable directory counts as not a system directory, so
            // callers keep processing it.
            try
            {
                result = directory.Attributes.HasFlag(FileAttributes.System);
            }
            catch (Exception ex)
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, Data.LogConstants.CoreUtilitiesCateogy, Data.LogMessages.FileSystemHelper_18, directory.FullName, ex.Message);
                });
            }
            return result;
        }

        /// <summary>Whether a file or a folder stands at the path.</summary>
        public static bool Exists(string path)
        {
            return File.Exists(path) || Directory.Exists(path);
        }

        /// <summary>Determines whether the file is a system file.</summary>
        /// <param name="info">The FileSystemCacheInfo instance.</param>
        /// <returns>True if the file is a system file; otherwise, false.</returns>
        public static bool IsSystemFile(FileSystemInfoCache info)
        {
            var result = false;
            // Any failure while reading the cached attributes yields false, logged with the
            // directory message.
            try
            {
                result = info.Attributes.HasFlag(FileAttributes.System);
            }
            catch (Exception ex)
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, Data.LogConstants.CoreUtilitiesCateogy, Data.LogMessages.FileSystemHelper_18, info.FullName, ex.Message);
                });
            }
            return result;
        }
    }
}
