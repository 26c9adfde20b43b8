using System.IO;

namespace ListMetadataCollator.Native
{
    /// <summary>
    /// Folder operations the export page calls through its Directory alias.
    /// </summary>
    internal static class Directory
    {
        internal static bool Exists(string path)
        {
            return System.IO.Directory.Exists(path);
        }

        internal static DirectoryInfo CreateDirectory(string path)
        {
            return System.IO.Directory.CreateDirectory(path);
        }
    }
}
