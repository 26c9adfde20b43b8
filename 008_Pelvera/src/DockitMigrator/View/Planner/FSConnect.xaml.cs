/*
 * Shows local drives and a browsable network hierarchy in a check-box tree, collects the checked
 * folder paths, and hands them to an inventory page or a migration connection page. Tree nodes are
 * built by CreateTreeViewItem with a placeholder child, and TreeViewItem_Expanded swaps that
 * placeholder for real children the first time a node opens. Each node's check state lives in a
 * TreeViewItemModel bound to its check box. Checking or unchecking a box updates the shared
 * _pathList and cascades the state to the node's loaded children. The button handlers pass
 * _pathList on to FSInventory or FSSharePointConnection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Media;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities.NetworkShare;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Interaction logic for FSConnect.xaml
    /// </summary>
    public partial class FSConnect : Page
    {
        /// <summary>
        /// Builds the top level of the tree: one enabled, unchecked node per drive from
        /// DriveInfo.GetDrives, plus a single Network root node that lazily expands into domains,
        /// servers, shares and folders.
        /// </summary>
        public FSConnect(ToolsPage toolsPage)
        {
            this.InitializeComponent();            
            toolsPageObj = toolsPage;
            foreach (DriveInfo drive in DriveInfo.GetDrives())
            {
                TrTreeView.Items.Add(CreateTreeViewItem(drive, null, false, true));                
            }

            // The root network node has no Path, and its type is Network rather than Folder, so
            // CreateTreeViewItem gives it no check box.
            NetWorkItem netWorkItem = new NetWorkItem();
            netWorkItem.Name = FSLocalizerProvider.Instance.FsNetworkText();
            netWorkItem.NetWorkType = NetWorkItem.NetworkType.Network;
            TrTreeView.Items.Add(CreateTreeViewItem(netWorkItem, null, false, true));
        }

        /// <summary>
        /// Set whenever the selection changes and cleared after an inventory page is built, so
        /// btnViewInventory_Click knows whether its cached FSInventory is stale.
        /// </summary>
        public bool NeedToGetInventory
        {
            get { return _needToGetInventory; }
            set { _needToGetInventory = value; }
        }

        public bool EnableConnectButton
        {
            get { return _enableConnectButton; }
            set { _enableConnectButton = value; }
        }

        /// <summary>
        /// Fills _shareNames with the child names for one level of the network hierarchy. The level
        /// is chosen by matching networkType, case-insensitively, against the localized Network,
        /// Domain and Server texts. Any other value leaves the list empty.
        /// </summary>
        public void GetNetworkSharedItems(string networkType, string DisplayName)
        {
            // Reset before the try so that a failed lookup, or an unmatched type, leaves callers
            // iterating an empty list instead of stale names from the previous call.
            _shareNames = new List<string>();
            try
            {
                Network network = new Network();
                if (string.Equals(networkType, FSLocalizerProvider.Instance.FsNetworkText(), StringComparison.InvariantCultureIgnoreCase))
                {
                    _shareNames = network.GetDomains();
                }
                else if (string.Equals(networkType, FSLocalizerProvider.Instance.FsDomainText(), StringComparison.InvariantCultureIgnoreCase))
                {
                    _shareNames = network.GetServersInDomain(DisplayName);
                }
                else if (string.Equals(networkType, FSLocalizerProvider.Instance.FsServerText(), StringComparison.InvariantCultureIgnoreCase))
                {
                    string errorMessage = string.Empty;
                    string servername = DisplayName;
                    // Every occurrence of the server prefix is stripped for the login message
                    // only; GetSharesInServer still receives the unmodified DisplayName.
                    servername = servername.Replace(FSLocalizerProvider.Instance.FsServerPrefix(), string.Empty);
                    // A login session is opened with empty credentials before the shares are
                    // listed. Any error text it produces lands in errorMessage, which is not read
                    // afterwards.
                    Network.CreateLoginSession(string.Format(FSLocalizerProvider.Instance.FsNetworkLoginMessage(), servername), "", "", ref errorMessage, true);
                    _shareNames = network.GetSharesInServer(DisplayName, Network.ShareFolderType.SHARES_VISIBLE);
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(LogSource.UpgradeUtility, FSLocalizerProvider.Instance.FsGetNetworkSharedItems(), ex.Message);
            }
        }

        /// <summary>
        /// Lazily populates a node the first time it is expanded. Every child is created with the
        /// parent's current check state and is disabled when the parent is checked, so a checked
        /// folder's new subfolders appear checked and locked.
        /// </summary>
        public void TreeViewItem_Expanded(object sender, RoutedEventArgs e)
        {            
            // e.Source is used rather than sender, so the node that actually expanded is populated
            // even if the event bubbled up from a nested item.
            var item = e.Source as TreeViewItem;            
            var ivm = item.DataContext as TreeViewItemModel;
            
            // A single string child is the placeholder added by CreateTreeViewItem, and its
            // presence means this node has never been expanded. Once the placeholder is cleared, a
            // failed load leaves the node permanently empty, because later expansions no longer
            // match this test.
            if (item.Items.Count == 1 && item.Items[0] is string)
            {                
                item.Items.Clear();

                DirectoryInfo expandedDir = null;
                if (item.Tag is DriveInfo)
                {                     
                    expandedDir = (item.Tag as DriveInfo).RootDirectory; 
                }
                if (item.Tag is DirectoryInfo)
                {
                    expandedDir = (item.Tag as DirectoryInfo);
                }                
                // Network nodes are handled entirely here and return early; only drive and
                // directory nodes reach the GetDirectories code below.
                if (item.Tag is NetWorkItem)
                {
                    NetWorkItem netWorkItem = item.Tag as NetWorkItem;
                    if (netWorkItem.NetWorkType == NetWorkItem.NetworkType.Network)
                    {
                        GetNetworkSharedItems(FSLocalizerProvider.Instance.FsNetworkText(), netWorkItem.Name);
                        foreach (var domain in _shareNames)
                        {
                            NetWorkItem domainItem = new NetWorkItem();
                            domainItem.Name = domain;
                            domainItem.NetWorkType = NetWorkItem.NetworkType.Domain;
                            item.Items.Add(CreateTreeViewItem(domainItem, item, ivm.IsChecked, ivm.IsChecked ? false : true));
                        }
                    }
                    else if (netWorkItem.NetWorkType == NetWorkItem.NetworkType.Domain)
                    {
                        GetNetworkSharedItems(FSLocalizerProvider.Instance.FsDomainText(), netWorkItem.Name);
                        foreach (var server in _shareNames)
                        {
                            NetWorkItem serverItem = new NetWorkItem();
                            serverItem.Name = server;
                            // Paths are built by concatenation with the server prefix. With prefix
                            // P, server S and share D, the server path is P+S, the share path is
                            // P+S+P+D, and the Share branch below enumerates P+P+S+P+D.
                            serverItem.Path = FSLocalizerProvider.Instance.FsServerPrefix() + server;
                            serverItem.NetWorkType = NetWorkItem.NetworkType.Server;
                            item.Items.Add(CreateTreeViewItem(serverItem, item, ivm.IsChecked, ivm.IsChecked ? false : true));
                        }
                    }
                    else if (netWorkItem.NetWorkType == NetWorkItem.NetworkType.Server)
                    {
                        GetNetworkSharedItems(FSLocalizerProvider.Instance.FsServerText(), netWorkItem.Name);
                        foreach (var sharename in _shareNames)
                        {
                            NetWorkItem shareItem = new NetWorkItem();
                            shareItem.Name = sharename;
                            shareItem.Path = netWorkItem.Path + FSLocalizerProvider.Instance.FsServerPrefix() + sharename;
                            shareItem.NetWorkType = NetWorkItem.NetworkType.Share;
                            item.Items.Add(CreateTreeViewItem(shareItem, item, ivm.IsChecked, ivm.IsChecked ? false : true));
                        }
                    }
                    else if (netWorkItem.NetWorkType == NetWorkItem.NetworkType.Share)
                    {
                        // Unlike the Folder branch, the share path is prefixed once more before
                        // enumeration, while Folder paths come back as full names from
                        // NativeDirectoryHelper and are used as they are.
                        string shareFolderPath = FSLocalizerProvider.Instance.FsServerPrefix() + (item.Tag as NetWorkItem).Path;
                        try
                        {
                            // Getting all folder paths                            
                            var subFolders = NativeDirectoryHelper.EnumerateDirectories(shareFolderPath, FSLocalizerProvider.Instance.FsWildcard()).Where(dir => !dir.Attributes.HasFlag(FileAttributes.System));
                            // Directories carrying the System attribute are filtered out, so they
                            // never appear as selectable folders.
                            foreach (var item2 in subFolders)
                            {
                                NetWorkItem folderItem = new NetWorkItem();
                                folderItem.Name = item2.Name;
                                folderItem.Path = item2.FullName;
                                folderItem.NetWorkType = NetWorkItem.NetworkType.Folder;
                                item.Items.Add(CreateTreeViewItem(folderItem, item, ivm.IsChecked, ivm.IsChecked ? false : true));
                            }
                        }
                        catch (Exception shareEx)
                        {
                            ActiveErrorLogWriter.WriteToLog(LogSource.UpgradeUtility, FSLocalizerProvider.Instance.FsTreeViewItemExpandedShare(), new object[] { FSLocalizerProvider.Instance.FsGetNetworkSharedItemsShare(), shareEx.Message });
                        }
                    }
                    else if(netWorkItem.NetWorkType == NetWorkItem.NetworkType.Folder)
                    {
                        // Folder nodes recurse the same way as shares; each subfolder becomes
                        // another Folder node with its own check box.
                        string shareFolderPath = (item.Tag as NetWorkItem).Path;
                        try
                        {
                            // Getting all folder paths                            
                            var subFolders = NativeDirectoryHelper.EnumerateDirectories(shareFolderPath, FSLocalizerProvider.Instance.FsWildcard()).Where(dir => !dir.Attributes.HasFlag(FileAttributes.System));
                            foreach (var item2 in subFolders)
                            {
                                NetWorkItem folderItem = new NetWorkItem();
                                folderItem.Name = item2.Name;
                                folderItem.Path = item2.FullName;
                                folderItem.NetWorkType = NetWorkItem.NetworkType.Folder;
                                item.Items.Add(CreateTreeViewItem(folderItem, item, ivm.IsChecked, ivm.IsChecked ? false : true));
                            }
                        }
                        catch (Exception shareEx)
                        {
                            ActiveErrorLogWriter.WriteToLog(LogSource.UpgradeUtility, FSLocalizerProvider.Instance.FsGetNetworkSharedItems(), new object[] { FSLocalizerProvider.Instance.FsGetNetworkSharedItemsNetworkLoginMessage(), shareEx.Message });
                        }
                    }
                    // Stops network nodes from falling through to the local-directory code, where
                    // expandedDir would still be null.
                    return;
                }
                DirectoryInfo[] subDirs = null;
                try
                {
                    // Reached only for DriveInfo or DirectoryInfo tags. An unreadable directory,
                    // such as one with access denied or a drive that isn't ready, throws here; the
                    // error is logged and the node stays empty.
                    subDirs = expandedDir.GetDirectories();
                    foreach (DirectoryInfo subDir in subDirs)
                    {
                        item.Items.Add(CreateTreeViewItem(subDir, item, ivm.IsChecked, ivm.IsChecked ? false : true));
                    }
                }
                catch(Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(LogSource.UpgradeUtility, FSLocalizerProvider.Instance.FsGetNetworkSharedItems(), new object[] { FSLocalizerProvider.Instance.FsTreeViewItemExpanded(), ex.Message });
                }
            }
        }

        /// <summary>
        /// Creates one tree node whose header is an optional check box followed by the display
        /// name. The check box's IsChecked and IsEnabled are bound two-way to a fresh
        /// TreeViewItemModel set as the node's DataContext. Tag keeps the source object, and the
        /// check box's Tag keeps the path later added to _pathList.
        /// </summary>
        private TreeViewItem CreateTreeViewItem(object source, TreeViewItem parentItem, bool isChecked, bool isEnabled)
        {
            bool showCheckBox = true;
            TreeViewItem treeViewItem = new TreeViewItem();
            treeViewItem.DataContext = new TreeViewItemModel { IsChecked = isChecked, IsEnabled = isEnabled };

            StackPanel headerPanel = new StackPanel();
            headerPanel.Orientation = Orientation.Horizontal;

            TextBlock tbName = new TextBlock();
            tbName.FontSize = 14;
            tbName.Margin = new Thickness(2);
            if (source is NetWorkItem)
            {
                tbName.Text = (source as NetWorkItem).Name;
            }
            else
            {
                tbName.Text = source.ToString();
            }

            CheckBox cbItem = new CheckBox();
            cbItem.Margin = new Thickness(2);

            // The binding path comes from FsIsChecked, the same call TreeViewItemModel uses when
            // raising PropertyChanged, so the two must stay identical or the box stops tracking
            // the model.
            Binding checkedBinding = new Binding
            {
                Path = new PropertyPath(FSLocalizerProvider.Instance.FsIsChecked()),
                Mode = BindingMode.TwoWay,
                UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
            };
            // The source is set explicitly to the model instead of relying on DataContext
            // inheritance, because the check box is not in the visual tree yet.
            checkedBinding.Source = treeViewItem.DataContext as TreeViewItemModel;
            BindingOperations.SetBinding(cbItem, ToggleButton.IsCheckedProperty, checkedBinding);

            Binding enabledBinding = new Binding
            {
                Path = new PropertyPath(FSLocalizerProvider.Instance.FsIsEnabled()),
                Mode = BindingMode.TwoWay,
                UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
            };
            enabledBinding.Source = treeViewItem.DataContext as TreeViewItemModel;
            BindingOperations.SetBinding(cbItem, UIElement.IsEnabledProperty, enabledBinding);

            cbItem.VerticalAlignment = VerticalAlignment.Center;
            cbItem.HorizontalAlignment = HorizontalAlignment.Center;
            cbItem.Unchecked += CheckBox_Unchecked;
            cbItem.Checked += CheckBox_Checked;

            // Drives and directories always get a check box, but a NetWorkItem gets one only when
            // it is a Folder. Network, domain, server and share nodes can be browsed but not
            // selected.
            if (source is DriveInfo)
            {
                cbItem.Tag = (source as DriveInfo).RootDirectory.FullName;
            }
            else if (source is DirectoryInfo)
            {
                cbItem.Tag = (source as DirectoryInfo).FullName;
            }
            else if (source is NetWorkItem)
            {
                cbItem.Tag = (source as NetWorkItem).Path;
                if ((source as NetWorkItem).NetWorkType != NetWorkItem.NetworkType.Folder)
                {
                    showCheckBox = false;
                }
            }

            if (showCheckBox)
            {
                headerPanel.Children.Add(cbItem);
            }
            headerPanel.Children.Add(tbName);

            treeViewItem.Header = headerPanel;
            treeViewItem.Tag = source;
            // The placeholder child makes WPF draw an expander even though the children have not
            // been loaded; TreeViewItem_Expanded detects and replaces it.
            treeViewItem.Items.Add(FSLocalizerProvider.Instance.FsPlaceholderItem());
            return treeViewItem;
        }

        // Add handler for ToggleButton.Checked event
        void CheckBox_Checked(object sender, RoutedEventArgs e)
        {
            // Any selection change re-enables the inventory button, marks the cached inventory as
            // stale and hides the no-path warning.
            btnInventory.IsEnabled = true;
            NeedToGetInventory = true;
            tbPath.Visibility = Visibility.Collapsed;
            CheckBox cbItem = e.OriginalSource as CheckBox;

            // While _flag is set, the check is a cascade from an ancestor, so the child's path is
            // not added; the checked ancestor's path already covers it. Duplicate paths are
            // skipped as well.
            if (!_flag && !_pathList.Contains(cbItem.Tag.ToString()))
            {
                _pathList.Add(cbItem.Tag.ToString());    
            }            

            // Walks up from the check box to its owning TreeViewItem; GetParent matches the exact
            // type only.
            DependencyObject current = VisualTree.GetParent(e.OriginalSource, typeof(TreeViewItem)) as TreeViewItem; 
            TreeViewItem parentTreeViewItem = current as TreeViewItem;
            // More than one child, or a single real TreeViewItem, means the children are loaded
            // and can be cascaded. A lone placeholder means nothing is loaded yet, and those
            // children inherit the checked state when they are created on expansion.
            if(parentTreeViewItem.Items.Count > 1)
            {
                CheckChildItems(parentTreeViewItem);
                return;
            }
            else if (parentTreeViewItem.Items.Count == 1 && parentTreeViewItem.Items[0] is TreeViewItem)
            {
                CheckChildItems(parentTreeViewItem);               
            }
            
        }

        /// <summary>
        /// Checks and locks each direct child. Setting IsChecked updates the child's bound check
        /// box, which runs CheckBox_Checked for that child and cascades further down the loaded
        /// subtree.
        /// </summary>
        void CheckChildItems(TreeViewItem e)
        {
            foreach (TreeViewItem item in e.Items)
            {
                TreeViewItemModel ivm = item.DataContext as TreeViewItemModel;
                // _flag is held only around the IsChecked assignment, so the nested Checked
                // handler sees it set and skips adding the child's path.
                _flag = true;
                ivm.IsChecked = true;
                _flag = false;
                ivm.IsEnabled = false;
            }
        }

        /// <summary>
        /// Mirror of CheckChildItems: it unchecks and re-enables every direct child, and the bound
        /// check boxes cascade the Unchecked handler further down.
        /// </summary>
        void UncheckChildItems(TreeViewItem e)
        {
            foreach (TreeViewItem item in e.Items)
            {
                TreeViewItemModel ivm = item.DataContext as TreeViewItemModel;
                _flag = true;
                ivm.IsChecked = false;
                _flag = false;
                ivm.IsEnabled = true;
            }
        }

        // Add handler for ToggleButton.Unchecked event
        void CheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            btnInventory.IsEnabled = true;
            NeedToGetInventory = true;
            // Unlike the Checked handler, this ignores _flag, so a cascade also removes any child
            // paths that were added on their own before the parent was checked.
            CheckBox cbItem = e.OriginalSource as CheckBox;
            if (_pathList.Contains(cbItem.Tag.ToString()))
            {
                _pathList.Remove(cbItem.Tag.ToString());
            }

            DependencyObject current = VisualTree.GetParent(e.OriginalSource, typeof(TreeViewItem)) as TreeViewItem;
            TreeViewItem parentTreeViewItem = current as TreeViewItem;
            if (parentTreeViewItem.Items.Count > 1)
            {
                UncheckChildItems(parentTreeViewItem);
                return;
            }
            else if (parentTreeViewItem.Items.Count == 1 && parentTreeViewItem.Items[0] is TreeViewItem)
            {
                UncheckChildItems(parentTreeViewItem);                
            }
        }

        /// <summary>
        /// Reuses the cached inventory page unless it was never built or the selection changed
        /// since the last one, then navigates to it.
        /// </summary>
        private void btnViewInventory_Click(object sender, RoutedEventArgs e)
        {
            if (_inventoryPage == null || NeedToGetInventory)
            {                
                _inventoryPage = new FSInventory(_pathList, toolsPageObj, this);
            }
            this.NavigationService.Navigate(_inventoryPage);
            NeedToGetInventory = false;
        }

        /// <summary>
        /// Requires at least one checked path; otherwise it just shows the tbPath warning. On
        /// success the tree is narrowed, a new FSInventory is shown in the frame and started, and
        /// the button is disabled until the selection changes again.
        /// </summary>
        void btnInventory_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (_pathList.Count > 0)
                {
                    TrTreeView.Width = 350;
                    EnableConnectButton = true;
                    bdInventory.Visibility = Visibility.Collapsed;
                    _inventoryPage = null;
                    btnInventory.IsEnabled = false;
                    _inventoryPage = new FSInventory(_pathList, toolsPageObj, this);
                    frMigrate.Visibility = Visibility.Visible;
                    frMigrate.Content = _inventoryPage;
                    _inventoryPage.StartInventory();
                    NeedToGetInventory = false;
                }
                else
                {
                    tbPath.Visibility = Visibility.Visible;
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(LogSource.UpgradeUtility, FSLocalizerProvider.Instance.FsConnectInventory(), ex.Message);
            }
        }

        /// <summary>
        /// Reuses a single FSSharePointConnection page, giving it the current _pathList each time,
        /// and navigates to it in file-system planning mode. Exceptions are caught and ignored
        /// without logging.
        /// </summary>
        private void btnMigrate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (_pathList.Count > 0)
                {
                    if (_shConnectPage == null)
                    {
                        _shConnectPage = new FSSharePointConnection(_pathList);
                    }
                    else
                    {
                        _shConnectPage._pathList = _pathList;
                    }
                    _shConnectPage.PlanningForFS = true;                    
                    this.NavigationService.Navigate(_shConnectPage);
                    tbPath.Visibility = Visibility.Collapsed;
                }
                else
                {
                    tbPath.Visibility = Visibility.Visible;
                }
            }
            catch (Exception)
            {

            }
        }        

        /// <summary>
        /// The path warning starts hidden and is shown only when a button is clicked with no paths
        /// selected.
        /// </summary>
        void Page_Loaded(object sender, RoutedEventArgs e)
        {
            tbPath.Visibility = Visibility.Collapsed;
        }

        #region Fields

        /// <summary>
        /// Holds the ToolsPage passed to the constructor, which is handed on to every FSInventory
        /// created here.
        /// </summary>
        private ToolsPage toolsPageObj;
        private FSInventory _inventoryPage;
        private FSSharePointConnection _shConnectPage;
        private bool _needToGetInventory = false;
        private bool _enableConnectButton = false;
        private List<string> _shareNames = null;
        /// <summary>
        /// True only while CheckChildItems or UncheckChildItems assigns a child's IsChecked, so
        /// CheckBox_Checked can tell a cascade apart from a direct user check.
        /// </summary>
        private bool _flag = false;
        /// <summary>
        /// The selected paths, taken from check box Tags. The same list instance is passed to the
        /// inventory and migration pages.
        /// </summary>
        private List<string> _pathList = new List<string>();

        #endregion
    }

    /// <summary>
    /// Lists only the immediate subdirectories of path as DirectoryItem objects whose Items lists
    /// are left empty. Errors from DirectoryInfo, such as a missing path, reach the caller.
    /// </summary>
    public class ItemProvider
    {
        public List<Item> GetItems(string path)
        {
            List<Item> myList = new List<Item>();

            DirectoryInfo dir = new DirectoryInfo(path);

            foreach (var subDir in dir.GetDirectories())
            {
                DirectoryItem item = new DirectoryItem
                {
                    Name = subDir.Name,
                    Path = subDir.FullName
                };

                myList.Add(item);
            }

            return myList;
        }
    }        

    /// <summary>
    /// Per-node view model for check state and enablement. The setters raise PropertyChanged even
    /// when the value is unchanged, and the property names come from the same localizer calls used
    /// for the bindings.
    /// </summary>
    public class TreeViewItemModel : INotifyPropertyChanged
    {
        bool _isChecked;
        /// <summary>
        /// Nodes start enabled, so a check box is usable unless a checked parent has disabled it.
        /// </summary>
        bool _isEnabled = true;
        int _nodeId = -1;

        public event PropertyChangedEventHandler PropertyChanged;
        private void NotifyPropertyChanged(String info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }

        public bool IsChecked
        {
            get { return _isChecked; }
            set
            {
                _isChecked = value;
                NotifyPropertyChanged(FSLocalizerProvider.Instance.FsIsChecked());
            }
        }

        public bool IsEnabled
        {
            get { return _isEnabled; }
            set
            {
                _isEnabled = value;
                NotifyPropertyChanged(FSLocalizerProvider.Instance.FsIsEnabled());
            }
        }
        /// <summary>
        /// Defaults to -1 and is not read or written by the tree code here.
        /// </summary>
        public int NodeId
        {
            set { _nodeId = value; }
            get { return _nodeId; }
        }
    }
    public class Item
    {
        public string Name { get; set; }
        public string Path { get; set; }
    }
    public class DirectoryItem : Item
    {
        public List<Item> Items { get; set; }

        public DirectoryItem()
        {
            this.Items = new List<Item>();
        }
    }

    /// <summary>
    /// Describes one node of the browsable network hierarchy: Name is displayed, Path is what
    /// enumeration and path selection use, and the type decides how expansion proceeds.
    /// </summary>
    public class NetWorkItem
    {
        public string Name { get; set; }
        public string Path { get; set; }
        public NetworkType NetWorkType { get; set; }

        /// <summary>
        /// Each level expands into the next: Network lists domains, Domain lists servers, Server
        /// lists shares, and Share and Folder list subfolders.
        /// </summary>
        public enum NetworkType
        {
            Network,
            Domain,
            Server,
            Share,            
            Folder
        }
    }
    /// <summary>
    /// Helpers for searching the WPF visual tree up or down from an element.
    /// </summary>
    public static class VisualTree
    {
        /// <summary>
        /// Depth-first search for the first descendant, or the element itself, whose runtime type
        /// equals type exactly; derived types do not match. Any exception is swallowed, so the
        /// result is whatever was found before it, usually null.
        /// </summary>
        public static Visual GetDescendantByType(Visual element, Type type)
        {
            Visual foundElement = null;

            try
            {
                if (element == null)
                    return null;

                if (element.GetType() == type)
                    return element;

                // Applying the template first makes sure a templated control's visual children
                // exist before they are counted.
                if (element is FrameworkElement)
                    (element as FrameworkElement).ApplyTemplate();

                for (int i = 0; i < VisualTreeHelper.GetChildrenCount(element); i++)
                {
                    foundElement = (GetDescendantByType(VisualTreeHelper.GetChild(element, i) as Visual, type));
                    if (foundElement != null)
                        break;
                }
            }
            catch (Exception)
            {

            }

            return foundElement;
        }

        ///<summary>
        /// Gets the ancestor of the DependencyObject according to the type passed.
        ///</summary>

        public static object GetParent(object child, Type parentType)
        {
            // A non-DependencyObject child yields null right away. The walk uses exact type
            // equality, so a subclass of parentType is passed over.
            DependencyObject obj = child as DependencyObject;
            try
            {
                while (obj != null)
                {
                    if (obj.GetType() == parentType)
                    {
                        return obj;
                    }

                    obj = VisualTreeHelper.GetParent(obj);
                }
            }
            catch (Exception)
            {

            }

            return null;
        }

        /// <summary>
        /// Unlike GetParent, this matches with an is test, so any TreeViewItem subclass stops the
        /// walk. The result is null when no TreeViewItem ancestor exists.
        /// </summary>
        public static TreeViewItem VisualUpwardSearch(DependencyObject source)
        {
            while (source != null && !(source is TreeViewItem))
                source = VisualTreeHelper.GetParent(source);

            return source as TreeViewItem;
        }
    }
}
