using System;
using System.IO;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// A file or folder of a migration source, read once from the disk: the attributes given
    /// are used when the entry cannot be read (an absent path counts as a file).
    /// </summary>
    public partial class FileSystemInfoCache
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

        /// <summary>The name as it stands on the disk, and the name a renaming rule gives it.</summary>
        public NameLiteral NameLiteral
        {
            get { return _nameLiteral ?? (_nameLiteral = new NameLiteral(Name)); }
        }

        private NameLiteral _nameLiteral;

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

    /// <summary>An entry's name on the disk and the name it takes in the target.</summary>
    public sealed class NameLiteral
    {
        public NameLiteral(string name)
        {
            Name = name;
            NewName = name;
        }

        public string Name { get; }

        public string NewName { get; set; }

        public override string ToString() => NewName;
    }
}
