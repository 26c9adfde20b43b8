using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The file share list of the explorer: the main view model it reports to and the SharePoint
    /// list beside it that items are moved into.
    /// </summary>
    public class FileShareListViewModel : ViewModelBase
    {
        private string _currentPath = string.Empty;

        public MainViewModel MainViewModel { get; set; }
        public SharePointExplorerListViewModel SharePointListViewModel { get; set; }

        /// <summary>The folders and files of the folder or share on show, folders first.</summary>
        public ObservableCollection<FSListModel> FileShareItems { get; } = new ObservableCollection<FSListModel>();

        /// <summary>The folder or share on show.</summary>
        public string CurrentPath
        {
            get { return _currentPath; }
            private set { _currentPath = value; OnPropertyChanged(); }
        }

        /// <summary>
        /// True when the list already shows the path, so the breadcrumb leaves it as it is;
        /// false when the list is to be filled from that path.
        /// </summary>
        public bool CanChangeDataContext(string path)
        {
            return !string.IsNullOrEmpty(path) &&
                   string.Equals(CurrentPath.TrimEnd('\\', '/'), path.TrimEnd('\\', '/'), StringComparison.InvariantCultureIgnoreCase);
        }

        public bool CanChangeDataContext(FSListModel networkItem)
        {
            return networkItem != null && CanChangeDataContext(networkItem.FullPath);
        }

        /// <summary>The explorer's start: the desktop's folders and files.</summary>
        public void Load()
        {
            EnumurateItemsByPath(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));
        }

        /// <summary>Shows the folders, then the files, of a local folder.</summary>
        public void EnumurateItemsByPath(string path)
        {
            try
            {
                var items = FileShareFolder.GetEntries(path)
                    .Select(entry => entry is FileInfo file
                        ? new FSListModel(file.FullName, file.Name, file.Extension, file.LastWriteTime.ToString(CultureInfo.CurrentCulture), file.Length.ToString(CultureInfo.CurrentCulture), null)
                        : new FSListModel(entry.FullName, entry.Name, string.Empty, entry.LastWriteTime.ToString(CultureInfo.CurrentCulture), string.Empty, null))
                    .ToList();
                FileShareItems.Clear();
                foreach (var item in items) FileShareItems.Add(item);
                CurrentPath = new DirectoryInfo(path).FullName;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), nameof(FileShareListViewModel), nameof(EnumurateItemsByPath), ex.Message);
            }
        }

        /// <summary>Shows the folders and files of a network share, each marked as of that share.</summary>
        public void DisplayNetworkItems(FSListModel networkItem)
        {
            EnumurateItemsByPath(networkItem.FullPath);
            foreach (var item in FileShareItems)
            {
                item.IsNetworkShare = true;
                item.NetWorkType = networkItem.NetWorkType;
                item.NetWorkFolderPath = networkItem.FullPath;
            }
        }
    }

    /// <summary>What the file share list shows of a folder.</summary>
    public static class FileShareFolder
    {
        /// <summary>A folder's visible subfolders by name, then its visible files by name.</summary>
        public static List<FileSystemInfo> GetEntries(string path)
        {
            var directory = new DirectoryInfo(path);
            return directory.GetDirectories().Cast<FileSystemInfo>()
                .Where(d => (d.Attributes & FileAttributes.Hidden) == 0)
                .OrderBy(d => d.Name, StringComparer.CurrentCultureIgnoreCase)
                .Concat(directory.GetFiles()
                    .Where(f => (f.Attributes & FileAttributes.Hidden) == 0)
                    .OrderBy(f => f.Name, StringComparer.CurrentCultureIgnoreCase))
                .ToList();
        }
    }
}
