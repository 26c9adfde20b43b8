using System.Windows.Media;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>A metadata file listed on the metadata screen: its name, path, extension and icon.</summary>
    public class SPListViewMetadataItem
    {
        public SPListViewMetadataItem(string name, string path, string extension, ImageSource icon)
        {
            Name = name;
            Path = path;
            Extension = extension;
            Icon = icon;
        }

        public string Name { get; }
        /// <summary>The file name the screen compares to keep a file from being listed twice.</summary>
        public string MDFileName => Name;
        public string Path { get; }
        public string Extension { get; }
        public ImageSource Icon { get; }
    }
}
