using System;

using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    public partial class CMPackageCloudStorageClient
    {
        /// <summary>The source file or folder a manifest record stands for.</summary>
        public sealed class SourceItemInfo
        {
            public SourceItemInfo(FileSystemInfoCache info)
            {
                FullName = info.FullName;
                Title = info.Name;
                IsFolder = info.IsDirectory;
                Created = info.CreationTime;
                Modified = info.LastWriteTime;
                Size = info.Length;
            }

            /// <summary>The item's id in its source list; 0 for a file share item.</summary>
            public int Id { get; set; }

            public string FullName { get; }

            public string Title { get; }

            public bool IsFolder { get; }

            public DateTime Created { get; set; }

            public DateTime Modified { get; set; }

            public long Size { get; set; }

            /// <summary>The source list the item comes from; null for a file share item.</summary>
            public Pelvera.DocKIT.Utilities.ISPListInfo ContainingList { get; set; }
        }
    }
}
