using System;
using System.IO;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// A file or folder of a migration source, read once from the disk: the attributes given
    /// are used when the entry cannot be read (an absent path counts as a file).
    /// </summary>
    public class FileSystemInfoCache
    {
        public FileSystemInfoCache(string path, FileAttributes attributes)
        {
            FullName = path;
            Attributes = attributes;
            Exists = true;
            if (Directory.Exists(path))
            {
                var info = new DirectoryInfo(path);
                Attributes = info.Attributes;
                CreationTime = info.CreationTime;
                LastWriteTime = info.LastWriteTime;
            }
            else if (File.Exists(path))
            {
                var info = new FileInfo(path);
                Attributes = info.Attributes;
                Length = info.Length;
                CreationTime = info.CreationTime;
                LastWriteTime = info.LastWriteTime;
            }
            else
            {
                Exists = false;
            }
        }

        public bool Exists { get; }

        public string FullName { get; }

        public string Name
        {
            get { return Path.GetFileName(FullName.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)); }
        }

        /// <summary>The name as it stands on the disk, before any renaming rule.</summary>
        public string NameLiteral
        {
            get { return Name; }
        }

        public string Extension
        {
            get { return Path.GetExtension(FullName); }
        }

        public FileAttributes Attributes { get; }

        public bool IsDirectory
        {
            get { return (Attributes & FileAttributes.Directory) == FileAttributes.Directory; }
        }

        public long Length { get; }

        public DateTime CreationTime { get; }

        public DateTime LastWriteTime { get; }
    }
}
