using System.Collections.Generic;
using System.IO;

namespace DockitMigrator.View.Planner
{
    /// <summary>Lists the folders of a local or shared folder for the folder browser.</summary>
    internal static class NativeDirectoryHelper
    {
        internal static IEnumerable<DirectoryInfo> EnumerateDirectories(string path, string searchPattern)
        {
            return new DirectoryInfo(path).EnumerateDirectories(searchPattern);
        }
    }
}
