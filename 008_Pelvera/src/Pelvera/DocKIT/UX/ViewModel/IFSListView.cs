/*
 * Describes a node of a file system tree: name, icon, full path, expansion state and observable
 * children. Because the node raises change notifications, bound views follow its changes.
 */
using System.Collections.ObjectModel;
using System.Windows.Media.Imaging;
using System.Windows;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using System.ComponentModel;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public interface IFSListView : INotifyPropertyChanged
    {
        string FriendlyName { get; set; }
        BitmapSource MyIcon { get; set; }
        string FullPathName { get; set; }
        ObservableCollection<IFSListView> Children { get; }
        bool IsExpanded { get; set; }
        bool IncludeFileChildren { get; set; }
        void DeleteChildren();
    }
}
