using System.IO;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The file share explorer's list: the folders and files of the folder the breadcrumb above
    /// it shows. Opening a folder moves the breadcrumb to it, which fills the list.
    /// </summary>
    public partial class FileShareListView : UserControl
    {
        /// <summary>The breadcrumb above the list.</summary>
        public BreadCrumbControl FileShareBreadCrumb { get; set; }

        public FileShareListView()
        {
            InitializeComponent();
        }

        private void lvItems_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            var item = lvItems.SelectedItem as FSListModel;
            if (item != null && Directory.Exists(item.FullPath))
            {
                FileShareBreadCrumb?.AddBreadCrumbItem(item.FullPath);
            }
        }
    }
}
