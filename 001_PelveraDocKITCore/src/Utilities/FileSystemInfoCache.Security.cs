using System.IO;
using System.Security.AccessControl;

namespace Pelvera.DocKIT.Core.Utilities
{
    public partial class FileSystemInfoCache
    {
        /// <summary>The access rules of the folder or file as they stand on the disk.</summary>
        public FileSystemSecurity GetAccessControl()
        {
            if (Directory.Exists(FullName))
                return new DirectoryInfo(FullName).GetAccessControl();
            return new FileInfo(FullName).GetAccessControl();
        }
    }
}
