using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The file share breadcrumb's view model: the trail from a root to the folder on show, the
    /// root entries, the typed paths and the back/forward history.
    /// </summary>
    public class BreadCrumbTreeItem : ViewModelBase
    {
        private readonly object _lock = new object();

        public BreadCrumbTreeItem()
        {
            // The trail and the roots are filled off the UI thread.
            System.Windows.Data.BindingOperations.EnableCollectionSynchronization(BreadCrumbTreeItems, _lock);
            System.Windows.Data.BindingOperations.EnableCollectionSynchronization(RootItems, _lock);
            System.Windows.Data.BindingOperations.EnableCollectionSynchronization(AutoFillItems, _lock);
        }

        /// <summary>The explorer list the breadcrumb moves.</summary>
        public FileShareListViewModel FileShareVM { get; set; }

        /// <summary>The entry whose children are being loaded or shown.</summary>
        public BreadCrumbTreeItemDataModel CurrentbreadCrumbTreeItem { get; set; }

        public ObservableCollection<BreadCrumbTreeItemDataModel> BreadCrumbTreeItems { get; } = new ObservableCollection<BreadCrumbTreeItemDataModel>();
        public ObservableCollection<BreadCrumbTreeItemDataModel> RootItems { get; } = new ObservableCollection<BreadCrumbTreeItemDataModel>();
        public ObservableCollection<BreadCrumbTreeItemDataModel> RootComboItems => RootItems;
        public ObservableCollection<string> AutoFillItems { get; } = new ObservableCollection<string>();
        public BreadCrumbNavigationStack NavigationStackContainer { get; } = new BreadCrumbNavigationStack();

        public BitmapSource IconImage => BreadCrumbTreeItems.LastOrDefault()?.MyIcon;

        private string _autoFillTextBoxValue;
        public string AutoFillTextBoxValue
        {
            get { return _autoFillTextBoxValue; }
            set { _autoFillTextBoxValue = value; OnPropertyChanged(); }
        }

        private string _selectedautoFillItem;
        public string SelectedautoFillItem
        {
            get { return _selectedautoFillItem; }
            set { _selectedautoFillItem = value; OnPropertyChanged(); }
        }

        /// <summary>Keeps a typed path for the auto-fill list, once.</summary>
        public void AddAutoFillItem(string path)
        {
            if (!string.IsNullOrWhiteSpace(path) && !AutoFillItems.Contains(path))
                AutoFillItems.Add(path);
        }

        /// <summary>Offers the subfolders of the folder a typed path is in.</summary>
        public void CheckAndEnumurateAutoCompleteDirectories(string text)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(text)) return;
                var folder = Path.GetDirectoryName(text);
                if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder)) return;
                foreach (var directory in Directory.GetDirectories(folder))
                    AddAutoFillItem(directory);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, "CheckAndEnumurateAutoCompleteDirectories", ex.Message);
            }
        }

        private static BreadCrumbTreeItemDataModel NewItem(string name, string path)
        {
            return new BreadCrumbTreeItemDataModel
            {
                FileName = name,
                FilePath = path,
                State = BreadCrumbItemState.UnLoaded,
                BreadCrumbCategory = path.StartsWith(@"\\") ? FileShareCategory.NetworkShare : FileShareCategory.LocalShare
            };
        }

        /// <summary>The root entries: the desktop, the documents folder and this computer.</summary>
        public void EnumurateRootComboItems()
        {
            lock (_lock)
            {
                RootItems.Clear();
                RootItems.Add(NewItem(Path.GetFileName(Environment.GetFolderPath(Environment.SpecialFolder.Desktop)), Environment.GetFolderPath(Environment.SpecialFolder.Desktop)));
                RootItems.Add(NewItem(Path.GetFileName(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)), Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)));
                RootItems.Add(NewItem(Constants.THIS_PC, Constants.COMPUTER_PATH));
            }
        }

        /// <summary>When the trail overflows, its entries lead the root list.</summary>
        public void ChangeRootItems()
        {
            lock (_lock)
            {
                RootItems.Clear();
                foreach (var item in BreadCrumbTreeItems.ToList())
                    RootItems.Add(item);
            }
        }

        private Task LoadChildren(Func<IEnumerable<BreadCrumbTreeItemDataModel>> children)
        {
            var item = CurrentbreadCrumbTreeItem;
            return Task.Run(() =>
            {
                if (item == null) return;
                var list = new ObservableCollection<BreadCrumbTreeItemDataModel>();
                try
                {
                    foreach (var child in children()) list.Add(child);
                }
                catch (Exception ex)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, "LoadChildren", ex.Message);
                }
                item.Children = list;
                item.State = BreadCrumbItemState.Loaded;
            });
        }

        /// <summary>This computer's children: its ready drives.</summary>
        public Task LoadLocalDrives()
        {
            return LoadChildren(() => DriveInfo.GetDrives().Where(d => d.IsReady).Select(d => NewItem(d.Name, d.RootDirectory.FullName)));
        }

        /// <summary>A folder's children: its subfolders.</summary>
        public Task EnumurateDirectories()
        {
            var path = CurrentbreadCrumbTreeItem?.FilePath;
            return LoadChildren(() => Directory.GetDirectories(path).Select(d => NewItem(Path.GetFileName(d), d)));
        }

        /// <summary>A share's children: its folders, read through the UNC path.</summary>
        public Task EnumurateNetworkShareItems()
        {
            return EnumurateDirectories();
        }

        /// <summary>A chosen entry ends the trail: entries after it go, a child of the tail is added.</summary>
        public Task AddBreadCrumbItem(BreadCrumbTreeItemDataModel item)
        {
            return Task.Run(() => EnumurateBreadCrumbItems(item.FilePath));
        }

        public Task AddBreadCrumbTail(BreadCrumbTreeItemDataModel item)
        {
            return AddBreadCrumbItem(item);
        }

        /// <summary>Builds the trail from a path: one entry per folder from its root down.</summary>
        public void EnumurateBreadCrumbItems(string path)
        {
            if (string.IsNullOrWhiteSpace(path)) return;
            var items = new List<BreadCrumbTreeItemDataModel>();
            if (path == Constants.COMPUTER_PATH)
            {
                items.Add(NewItem(Constants.THIS_PC, Constants.COMPUTER_PATH));
            }
            else
            {
                var unc = path.StartsWith(@"\\");
                var parts = path.Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
                var current = unc ? @"\\" : (path.StartsWith("/") ? "/" : string.Empty);
                for (int i = 0; i < parts.Length; i++)
                {
                    current = i == 0 ? current + parts[i] + (unc || path.StartsWith("/") ? string.Empty : Path.DirectorySeparatorChar.ToString())
                                     : Path.Combine(current, parts[i]);
                    items.Add(NewItem(parts[i], current));
                }
            }
            EnumurateNavigationStackItems(items);
        }

        /// <summary>Shows a trail kept in the history.</summary>
        public void EnumurateNavigationStackItems(List<BreadCrumbTreeItemDataModel> items)
        {
            lock (_lock)
            {
                BreadCrumbTreeItems.Clear();
                foreach (var item in items) BreadCrumbTreeItems.Add(item);
                CurrentbreadCrumbTreeItem = items.LastOrDefault();
            }
            OnPropertyChanged(nameof(IconImage));
        }

        /// <summary>Keeps the trail on show in the history; forward entries past it are dropped.</summary>
        public Task AddNavigationStackItems()
        {
            return Task.Run(() =>
            {
                lock (_lock)
                {
                    var stack = NavigationStackContainer;
                    if (stack.NavigationIndex < stack.NavigationStackItems.Count)
                        stack.NavigationStackItems.RemoveRange(stack.NavigationIndex, stack.NavigationStackItems.Count - stack.NavigationIndex);
                    stack.NavigationStackItems.Add(BreadCrumbTreeItems.ToList());
                    stack.NavigationIndex = stack.NavigationStackItems.Count;
                }
            });
        }
    }

    /// <summary>The file share breadcrumb's back/forward history.</summary>
    public class BreadCrumbNavigationStack
    {
        public int NavigationIndex { get; set; }
        public List<List<BreadCrumbTreeItemDataModel>> NavigationStackItems { get; } = new List<List<BreadCrumbTreeItemDataModel>>();
    }
}
