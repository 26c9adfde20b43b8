using System.IO;

namespace Pelvera.DocKIT.Core
{
    public static partial class Product
    {
        /// <summary>Where the icons of the source site's lists are kept, beside the target's icons.</summary>
        public static string SourceIconFolderPath
        {
            get { return Path.Combine(SettingsFolderPath, "SourceIcons"); }
        }

        /// <summary>Where the screens put copies of files they read, such as a metadata workbook.</summary>
        public static string TempFolder
        {
            get { return Path.Combine(CommonUserDataFolderPath, "Temp"); }
        }
    }
}
