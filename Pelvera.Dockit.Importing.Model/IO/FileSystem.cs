using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Pelvera.Dockit.Importing.Model.IO
{
    /// <summary>The files below a source folder, as an import job walks them.</summary>
    public static class File
    {
        /// <summary>
        /// The files of a folder (and its subfolders when asked); folders that cannot be read are
        /// skipped when <paramref name="skipInaccessible"/> is set. Adds their sizes to <paramref name="totalSize"/>.
        /// </summary>
        public static IEnumerable<string> GetFiles(string path, SearchOption searchOption, bool skipInaccessible, ref long totalSize)
        {
            List<string> files = new List<string>();
            foreach (string folder in new[] { path }.Concat(searchOption == SearchOption.AllDirectories ? Directory.GetFolders(path, searchOption, skipInaccessible) : Enumerable.Empty<string>()))
            {
                string[] found;
                try { found = System.IO.Directory.GetFiles(folder); }
                catch (System.UnauthorizedAccessException) when (skipInaccessible) { continue; }
                foreach (string file in found)
                {
                    totalSize += new FileInfo(file).Length;
                    files.Add(file);
                }
            }
            return files;
        }

        public static IEnumerable<string> GetFiles(string path, SearchOption searchOption, ref long totalSize)
        {
            return GetFiles(path, searchOption, false, ref totalSize);
        }

        public static bool Exists(string path)
        {
            return System.IO.File.Exists(path);
        }

        /// <summary>A size as bytes, KB, MB, GB or TB, for example "1.5 KB".</summary>
        public static string StrFormatByteSize(long size)
        {
            string[] units = { "bytes", "KB", "MB", "GB", "TB" };
            double value = size;
            int unit = 0;
            while (value >= 1024 && unit < units.Length - 1) { value /= 1024; unit++; }
            return value.ToString(unit == 0 ? "#,##0" : "#,##0.##") + " " + units[unit];
        }

        public static long GetFileLength(string path)
        {
            return new FileInfo(path).Length;
        }
    }

    /// <summary>The folders below a source folder.</summary>
    public static class Directory
    {
        public static bool Exists(string path)
        {
            return System.IO.Directory.Exists(path);
        }

        public static IEnumerable<string> GetFolders(string path, SearchOption searchOption)
        {
            return GetFolders(path, searchOption, false);
        }

        /// <summary>The subfolders of a folder, at every depth when asked; unreadable ones are skipped when <paramref name="skipInaccessible"/> is set.</summary>
        public static IEnumerable<string> GetFolders(string path, SearchOption searchOption, bool skipInaccessible)
        {
            List<string> folders = new List<string>();
            string[] children;
            try { children = System.IO.Directory.GetDirectories(path); }
            catch (System.UnauthorizedAccessException) when (skipInaccessible) { return folders; }
            foreach (string child in children)
            {
                folders.Add(child);
                if (searchOption == SearchOption.AllDirectories) { folders.AddRange(GetFolders(child, searchOption, skipInaccessible)); }
            }
            return folders;
        }
    }
}
