/*
 * Carries the data for one list entry: path, name, extension, date and size as strings, an icon
 * bitmap, and flags and text describing a network share.
 */
using System.Windows.Media.Imaging;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class FSListViewItem
    {
        public string FullPathName { get; set; }
        public string Name { get; set; }
        public string Ext { get; set; }
        public string Date { get; set; }
        public string Size { get; set; }
        public BitmapSource MyIcon { get; set; }
        public bool IsNetworkShare { get; set; }
        public string NetWorkType { get; set; }
        public string NetWorkDisplayName { get; set; }
        public string NetWorkFolderPath { get; set; }
    }
}
