/*
 * Code-behind for a WPF breadcrumb bar that works in two modes, chosen by the DataContext: file
 * shares (local and network) with a BreadCrumbTreeItem view model, and SharePoint with a
 * SharePointBreadCrumbControlViewModel. A host calls Load or LoadSharePointBreadCrumb to bind the
 * shared visuals to the matching view model properties. After that, each handler casts the
 * DataContext to tell which mode it is in. Trail clicks, typed paths from the auto-fill popup, and
 * back/forward history steps first update the view model and then point the main file list or the
 * SharePoint explorer at the chosen location. Much of the view model work runs on thread-pool
 * tasks that are not awaited, and many handlers log exceptions instead of rethrowing them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using Logging = Pelvera.DocKIT.Core.Logging;
using MessageBox = System.Windows.MessageBox;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for BreadCrumbControl.xaml
    /// </summary>
    public partial class BreadCrumbControl : System.Windows.Controls.UserControl
    {

        /// <summary>
        /// InitializeComponent builds the XAML tree, so the named elements used below exist. No
        /// binding to a view model is made until Load or LoadSharePointBreadCrumb runs.
        /// </summary>
        public BreadCrumbControl()
        {
            InitializeComponent();
        }
        #region Private Methods

        private void tailTextBox_Loaded(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Detaches the icon, the styles and the item sources from the trail visuals, so the
        /// bindings of the next mode start from an empty state. SetBinding and
        /// LoadSharePointBreadCrumb both call this before attaching their own bindings.
        /// </summary>
        private void ClearResources()
        {
            try
            {
                iconImage.Source = null;
                rootNodesComboBox.Style = null;
                rootNodesComboBox.ItemsSource = null;
                breadCrumbItemsListView.Style = null;
                breadCrumbItemsListView.ItemContainerStyle = null;
                breadCrumbItemsListView.ItemsSource = null;
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "BreadCrumbControl", "ClearResources", ex.Message);
            }
        }
        /// <summary>
        /// Binds the trail visuals for file-share mode. The paths IconImage, RootComboItems and
        /// BreadCrumbTreeItems resolve against whatever DataContext the control holds. FindResource
        /// throws when a key is missing; the catch logs that, and the steps after the failing one
        /// are not applied.
        /// </summary>
        private void SetBinding()
        {
            try
            {
                ClearResources();
                iconImage.SetBinding(Image.SourceProperty, new System.Windows.Data.Binding("IconImage"));
                rootNodesComboBox.Style = this.FindResource("RootNodesComboBox") as Style;
                rootNodesComboBox.SetBinding(ComboBox.ItemsSourceProperty, new System.Windows.Data.Binding("RootComboItems"));
                breadCrumbItemsListView.Style = this.FindResource("BreadCrumbItemsListView") as Style;
                // This item container style is also used by AssignSharePointBreadCrumbResources.
                // Only the list and combo styles differ between the two modes.
                breadCrumbItemsListView.ItemContainerStyle = this.FindResource("BreadCrumbItemsListViewItemContainerStyle") as Style;
                breadCrumbItemsListView.SetBinding(ListView.ItemsSourceProperty, new System.Windows.Data.Binding("BreadCrumbTreeItems"));
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "BreadCrumbControl", "SetBinding", ex.Message);
            }
        }
        /// <summary>
        /// Puts the control into file-share mode. SetBinding runs first because it clears and
        /// rebinds the visuals. The typed-path box is then shown, and both history buttons start
        /// disabled because nothing has been navigated yet.
        /// </summary>
        public void Load()
        {
            try
            {
                SetBinding();
                tailTextBox.IsEnabled = true;
                tailTextBox.Visibility = Visibility.Visible;
                backBtn.IsEnabled = false;
                forwardBtn.IsEnabled = false;
                // If the DataContext is not a BreadCrumbTreeItem, only the bindings and button
                // states change, and no trail is seeded.
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    // Root combo entries are enumerated on a thread-pool task that is not awaited,
                    // so the desktop trail below is requested without waiting for it.
                    Task.Run(() => viewModel.EnumurateRootComboItems());
                    // Seeds the trail and the main list with the desktop folder.
                    // NavigateDirectoryToMainListView compares against this same path to choose
                    // FileShareVM.Load instead of enumerating by path.
                    AddBreadCrumbItem(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "BreadCrumbControl", "Load", ex.Message);
            }
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// Opening a segment's drop-down makes that segment the current item. Only while its State
        /// is UnLoaded does it ask the view model to load entries: drives for the COMPUTER_PATH
        /// entry, directories for other local entries, and share items for network entries. For an
        /// already loaded item, only the current item changes.
        /// </summary>
        private async void ComboBoxToggleButton_Click(object sender, RoutedEventArgs e)
        {
            var imageButton = sender as System.Windows.Controls.Primitives.ToggleButton;
            // The segment's data model travels on the toggle button's Tag. A Tag of another type
            // yields null, and the click does nothing.
            var item = imageButton.Tag as BreadCrumbTreeItemDataModel;
            if (item != null)
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                viewModel.CurrentbreadCrumbTreeItem = item;
                if (item.State == BreadCrumbItemState.UnLoaded)
                {
                    if (item.BreadCrumbCategory == FileShareCategory.LocalShare)
                    {
                        // string.Equals with two strings compares ordinally and case-sensitively,
                        // so only an exact COMPUTER_PATH match loads drives.
                        if (string.Equals(item.FilePath, Constants.COMPUTER_PATH))
                        {
                            await viewModel.LoadLocalDrives();
                        }
                        else
                        {
                            await viewModel.EnumurateDirectories();
                        }
                    }
                    else if (item.BreadCrumbCategory == FileShareCategory.NetworkShare)
                    {
                        await viewModel.EnumurateNetworkShareItems();
                    }
                }
            }
        }

        /// <summary>
        /// Reads the clicked segment's model from the button Tag. Because its static type is
        /// BreadCrumbTreeItemDataModel, the call binds to the file-share NodeButton_Clicked
        /// overload, not the SharePoint one.
        /// </summary>
        private void NodeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var button = sender as System.Windows.Controls.Button;
                var item = button.Tag as BreadCrumbTreeItemDataModel;
                NodeButton_Clicked(item);
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl",
                    "NodeButton_Click", ex.Message);
            }
        }

        /// <summary>
        /// Makes the item current and awaits the view model's AddBreadCrumbItem, then points the
        /// main list at it, so the trail is updated before the list changes. Local items navigate
        /// by FilePath and network items through an FSListModel; any other category only updates
        /// the trail. This method is async void, so a caller such as Backbtn_Clicked continues once
        /// the first await yields.
        /// </summary>
        private async void NodeButton_Clicked(BreadCrumbTreeItemDataModel item)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                viewModel.CurrentbreadCrumbTreeItem = item;
                await viewModel.AddBreadCrumbItem(item);
                if (item.BreadCrumbCategory == FileShareCategory.LocalShare)
                {
                    NavigateDirectoryToMainListView(item.FilePath);
                }
                else if (item.BreadCrumbCategory == FileShareCategory.NetworkShare)
                {
                    NavigateNetworkDirectoryToMainListView(item);
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl",
                    "NodeButton_Click", ex.Message);
            }
        }


        private void optionsUpBtn_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Runs after every key release in the typed-path box and always opens the auto-fill popup
        /// first. Down moves focus into a non-empty suggestion list. Return and Escape both commit
        /// or reject the typed text. Any other key refreshes the suggestion filter. Except for
        /// Return and Escape, every path ends by asking the view model for auto-complete
        /// directories for the text.
        /// </summary>
        private void TextBox_KeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                string tailItem = string.Empty;
                if (viewModel != null)
                {
                    // The current tail path is kept so that a rejected entry can put it back into
                    // the box.
                    tailItem = viewModel.BreadCrumbTreeItems.LastOrDefault().FilePath;
                }
                string text = string.Empty;
                if (tailTextBox != null && tailTextBox.Text != null)
                {
                    text = tailTextBox.Text;
                }
                autoFillPopup.IsOpen = true;
                if (e.Key == System.Windows.Input.Key.Down)
                {
                    if (autoFillListView.Items.Count > 0)
                    {
                        if (viewModel != null)
                        {
                            // Clears AutoFillItems and rewrites the typed text before focus moves.
                            // The CheckAndEnumurateAutoCompleteDirectories call at the end of this
                            // method then runs with the same text.
                            viewModel.AutoFillItems.Clear();
                            viewModel.AutoFillTextBoxValue = text;
                        }
                        autoFillListView.Focus();
                    }
                }
                else if (e.Key == System.Windows.Input.Key.Return || e.Key == System.Windows.Input.Key.Escape)
                {
                    // CheckPathExists accepts existing directories and the network-prefixed forms.
                    // A rejected path restores the last trail path into the box, returns to the
                    // trail view and closes the popup, all without navigating.
                    if (!CheckPathExists(text))
                    {
                        viewModel.AutoFillTextBoxValue = tailItem;
                        ShowBreadCrumbListView();
                        autoFillPopup.IsOpen =false ;
                        return;
                    }
                    // An accepted path is navigated to directly. The return skips the
                    // auto-complete request, because AutoFillItem_Selected empties the box.
                    AutoFillItem_Selected(text);
                    return;
                }
                else
                {
                    // Re-applies the suggestion filter so the list narrows to entries that start
                    // with the new text.
                    EnableFilter();
                }
                // Reached only for Down and for ordinary keys. The null-conditional call is
                // skipped when the DataContext is not the file-share view model.
                viewModel?.CheckAndEnumurateAutoCompleteDirectories(text);
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "TextBox_KeyUp", ex.Message);
            }
        }

        /// <summary>
        /// Commits a typed or chosen path. It records the path through AddAutoFillItem, switches
        /// from text entry back to the trail view, rebuilds the trail in the background and sends
        /// the main list to the path. Because this is a fresh navigation, back becomes enabled and
        /// forward disabled. The path always goes through local-directory navigation, whatever its
        /// prefix.
        /// </summary>
        private void AutoFillItem_Selected(string path)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    viewModel.AddAutoFillItem(path);
                    breadCrumbItemsSp.Visibility = Visibility.Visible;
                    breadCrumbItemsListView.Visibility = Visibility.Visible;
                    rootNodesComboBox.Visibility = Visibility.Visible;
                    iconImage.Visibility = Visibility.Visible;
                    breadCrumbItemsListView.Focus();
                    // Not awaited, so navigation of the main list below starts while the trail is
                    // still being enumerated.
                    Task.Run(() => viewModel.EnumurateBreadCrumbItems(path));
                    autoFillPopup.IsOpen = false;
                    NavigateDirectoryToMainListView(path);
                    // Leaves the box empty, so a later ShowBreadCrumbItems call refills it with
                    // the new tail path.
                    viewModel.AutoFillTextBoxValue = string.Empty;
                    backBtn.IsEnabled = true;
                    forwardBtn.IsEnabled = false; ;
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "AutoFillItem_Selected", ex.Message);
            }
        }
        /// <summary>
        /// Returns from text entry to the trail view. It acts only when the trail panel is
        /// collapsed; if the trail is already shown, nothing changes and focus does not move.
        /// </summary>
        private void ShowBreadCrumbListView()
        {
            try
            {
                if (breadCrumbItemsSp.Visibility == Visibility.Collapsed)
                {
                    breadCrumbItemsSp.Visibility = Visibility.Visible;
                    breadCrumbItemsListView.Visibility = Visibility.Visible;
                    rootNodesComboBox.Visibility = Visibility.Visible;
                    iconImage.Visibility = Visibility.Visible;
                    breadCrumbItemsListView.Focus();
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "ShowBreadCrumbListView", ex.Message);
            }
        }


        /// <summary>
        /// Refreshing the view re-runs its filtering, so each suggestion is tested again against
        /// the current text. The null check covers a resource that is not a CollectionViewSource.
        /// This method has no catch of its own, so exceptions (including a missing key from
        /// FindResource) reach the catch in TextBox_KeyUp.
        /// </summary>
        private void EnableFilter()
        {
            var cvs = this.FindResource("CollectionViewSourceAutoComplete") as System.Windows.Data.CollectionViewSource;
            if (cvs == null)
                return;
            System.ComponentModel.ICollectionView dataView = cvs.View;
            if (dataView != null)
            {
                dataView.Refresh();
            }
        }

        /// <summary>
        /// Filter for suggestion strings: an item passes only when it starts with the box text,
        /// compared case-insensitively under the invariant culture. Example: with "c:\pro" typed,
        /// "C:\Program Files" passes and "D:\Data" is rejected. An empty box lets every string
        /// pass; null text rejects all of them.
        /// </summary>
        private void CustomerFilter(object sender, System.Windows.Data.FilterEventArgs e)
        {
            var item = e.Item as string;
            if (tailTextBox != null && tailTextBox.Text != null)
            {
                if (item.StartsWith(tailTextBox.Text, StringComparison.InvariantCultureIgnoreCase))
                {
                    e.Accepted = true;
                    return;
                }
                e.Accepted = false;
            }
            else
            {
                e.Accepted = false;
            }
        }

        private void TextBox_GotFocus(object sender, RoutedEventArgs e)
        { }

        private void TextBox_LostFocus(object sender, RoutedEventArgs e)
        { }

        /// <summary>
        /// Copies the highlighted suggestion into both the box value and SelectedautoFillItem. When
        /// the selection is cleared, both receive null.
        /// </summary>
        private void autoFillListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (autoFillListView != null)
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;

                if (viewModel != null)
                {
                    var selectedPath = autoFillListView.SelectedItem as string;
                    viewModel.AutoFillTextBoxValue = selectedPath;
                    viewModel.SelectedautoFillItem = selectedPath;
                }
            }
        }
        /// <summary>
        /// Handles a click on a trail segment's Border. AddBreadCrumbTailItem is async void, so the
        /// SetSize call here runs as soon as that method returns, which can happen at its first
        /// unfinished await. AddBreadCrumbTailItem then calls SetSize again when its own work ends.
        /// </summary>
        private void Tail_Clicked(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var border = sender as Border;
                var item = border.Tag as BreadCrumbTreeItemDataModel;
                AddBreadCrumbTailItem(item);
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "Tail_Clicked", ex.Message);
            }
            this.SetSize();
        }

        /// <summary>
        /// Handles a trail entry shown in a Border whose Tag is the data model. The item becomes
        /// current, the auto-fill text and selection are cleared, the trail is rebuilt from its
        /// FilePath in the background, and the main list follows by category. A null item still
        /// clears the text but navigates nowhere.
        /// </summary>
        private void AutoFillItem_Selected(object sender, MouseButtonEventArgs e)
        {
            var viewModel = this.DataContext as BreadCrumbTreeItem;
            var border = sender as Border;
            var item = border.Tag as BreadCrumbTreeItemDataModel;
            if (viewModel != null) viewModel.CurrentbreadCrumbTreeItem = item;
            if (viewModel != null)
            {
                viewModel.AutoFillTextBoxValue = string.Empty;
                viewModel.SelectedautoFillItem = string.Empty;
                if (item != null)
                {
                    Task.Run(() => viewModel.EnumurateBreadCrumbItems(item.FilePath));
                    if (item.BreadCrumbCategory == FileShareCategory.LocalShare)
                    {
                        NavigateDirectoryToMainListView(item.FilePath);
                    }
                    else if (item.BreadCrumbCategory == FileShareCategory.NetworkShare)
                    {
                        NavigateNetworkDirectoryToMainListView(item);
                    }
                }
            }
            // Measures again after navigating, so the root combo's Tag reflects whether the trail
            // now overflows.
            this.SetSize();
        }

        /// <summary>
        /// Sends a local path to the main file list, but only when
        /// FileShareVM.CanChangeDataContext(path) returns false. The desktop folder, compared
        /// ignoring case, triggers FileShareVM.Load; every other path goes to EnumurateItemsByPath.
        /// Example: the desktop path typed in a different letter case still reloads the default
        /// view instead of enumerating.
        /// </summary>
        private void NavigateDirectoryToMainListView(string path)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null && !viewModel.FileShareVM.CanChangeDataContext(path))
                {
                    if (string.Equals(path, Environment.GetFolderPath(Environment.SpecialFolder.Desktop), StringComparison.InvariantCultureIgnoreCase))
                    {
                        viewModel.FileShareVM.Load();
                    }
                    else
                    {
                        viewModel.FileShareVM.EnumurateItemsByPath(path);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigateDirectoryToMainListView", ex.Message);
            }
        }

        /// <summary>
        /// Builds an FSListModel for a network entry: the entry's FilePath is both the full path
        /// and the display name, and the NetworkShareType's name is the type text. The model goes
        /// to DisplayNetworkItems only when CanChangeDataContext returns false. A null item does
        /// nothing.
        /// </summary>
        private void NavigateNetworkDirectoryToMainListView(BreadCrumbTreeItemDataModel networkItem)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    var netWorkModel = new FSListModel();
                    if (networkItem != null)
                    {
                        netWorkModel.NetWorkType = networkItem.NetworkShareType.ToString();
                        netWorkModel.FullPath = networkItem.FilePath;
                        netWorkModel.NetWorkDisplayName = networkItem.FilePath;
                        if (!viewModel.FileShareVM.CanChangeDataContext(netWorkModel))
                        {
                            viewModel.FileShareVM.DisplayNetworkItems(netWorkModel);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigateNetworkDirectoryToMainListView", ex.Message);
            }
        }


        //Add BreadCrumb item (full path--default)
        public void AddBreadCrumbItem(string path)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    // Shows the trail view first. THIS_PC, matched exactly, is then replaced by
                    // COMPUTER_PATH, so the trail enumeration and the main list receive the same
                    // path. The enumeration runs on a background task while navigation proceeds at
                    // once.
                    ShowBreadCrumbListView();
                    if (string.Equals(path, Constants.THIS_PC))
                    {
                        path = Constants.COMPUTER_PATH;
                    }
                    Task.Run(() => viewModel.EnumurateBreadCrumbItems(path));
                    NavigateDirectoryToMainListView(path);
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "AddBreadCrumbItem", ex.Message);
            }
        }

        //Add breadCrumb Item based on  single Tail Border Item Clicked
        public async void AddBreadCrumbTailItem(BreadCrumbTreeItemDataModel item)
        {
            // Shows the trail view, awaits the view model's AddBreadCrumbTail for the clicked tail
            // item, then navigates by category. SetSize sits after the catch, so the overflow
            // check runs even when navigation failed.
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                ShowBreadCrumbListView();
                await viewModel.AddBreadCrumbTail(item);
                if (item.BreadCrumbCategory == FileShareCategory.LocalShare)
                {
                    NavigateDirectoryToMainListView(item.FilePath);
                }
                else if (item.BreadCrumbCategory == FileShareCategory.NetworkShare)
                {
                    NavigateNetworkDirectoryToMainListView(item);
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "AddBreadCrumbTailItem", ex.Message);
            }
            SetSize();
        }

        /// <summary>
        /// Enters typed-path mode only while the text box is enabled. LoadSharePointBreadCrumb
        /// disables the box, so in SharePoint mode this click does nothing.
        /// </summary>
        private void OptionsBtn_Clicked(object sender, MouseButtonEventArgs e)
        {
            if (tailTextBox.IsEnabled)
            {
                ShowBreadCrumbItems();
            }
        }
        /// <summary>
        /// Enters text-entry mode by collapsing the icon, the root combo and the trail. When the
        /// box is blank and the trail has a tail path, that path is written into both the box value
        /// and the selected auto-fill item, and the box takes focus. Text the user has already
        /// typed is kept.
        /// </summary>
        private void ShowBreadCrumbItems()
        {
            try
            {
                breadCrumbItemsSp.Visibility = Visibility.Collapsed;
                breadCrumbItemsListView.Visibility = Visibility.Collapsed;
                rootNodesComboBox.Visibility = Visibility.Collapsed;
                iconImage.Visibility = Visibility.Collapsed;
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                string text = tailTextBox.Text;
                if (viewModel != null && string.IsNullOrWhiteSpace(text))
                {
                    var tailItem = viewModel.BreadCrumbTreeItems.Select(treeItem => treeItem.FilePath).LastOrDefault();
                    if (!string.IsNullOrWhiteSpace(tailItem))
                    {
                        viewModel.AutoFillTextBoxValue = tailItem;
                        viewModel.SelectedautoFillItem = tailItem;
                        tailTextBox.Focus();
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "OptionsBtn_Clicked", ex.Message);
            }
        }
        private void Viewbox_Changed(object sender, SizeChangedEventArgs e)
        {
            SetSize();
        }

        /// <summary>
        /// Decides whether the trail overflows its panel, with a 20-unit margin. Example: with a
        /// panel 500 wide and a list 490 wide, 490 ≥ 480, so the last entry is scrolled into view
        /// and the combo Tag becomes EXPAND. With a list 300 wide, the Tag becomes COLLAPSE. An
        /// overflowing list with no items leaves the Tag unchanged.
        /// </summary>
        public void SetSize()
        {
            try
            {
                if (breadCrumbItemsSp != null && breadCrumbItemsListView != null)
                {
                    var actualWidth = breadCrumbItemsListView.ActualWidth;
                    var parentActualWidth = (breadCrumbItemsSp.ActualWidth - 20);
                    if (actualWidth >= parentActualWidth)
                    {
                        if (breadCrumbItemsListView.Items.Count > 0)
                        {
                            breadCrumbItemsListView.ScrollIntoView(breadCrumbItemsListView.Items[breadCrumbItemsListView.Items.Count - 1]);
                            rootNodesComboBox.Tag = Constants.EXPAND;
                        }
                    }
                    else
                    {
                        rootNodesComboBox.Tag = Constants.COLLAPSE;
                    }
                }
                else
                {
                    // Reached while either trail element is still null; the collapsed state is
                    // then the fallback.
                    rootNodesComboBox.Tag = Constants.COLLAPSE;
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "SetSize", ex.Message);
            }
        }
        /// <summary>
        /// Applies the same width test as SetSize when the root combo loads. An overflowing trail
        /// asks the view model for ChangeRootItems; otherwise the root entries are enumerated
        /// again. Both run on background tasks that are not awaited.
        /// </summary>
        private void rootNodesComboBox_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                if (breadCrumbItemsSp != null && breadCrumbItemsListView != null)
                {
                    var viewModel = this.DataContext as BreadCrumbTreeItem;
                    var actualWidth = breadCrumbItemsListView.ActualWidth;
                    var parentActualWidth = (breadCrumbItemsSp.ActualWidth - 20);
                    if (actualWidth >= parentActualWidth)
                    {
                        if (viewModel != null)
                        {
                            Task.Run(() => viewModel.ChangeRootItems());
                        }
                    }
                    else
                    {
                        if (viewModel != null)
                        {
                            Task.Run(() => viewModel.EnumurateRootComboItems());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "rootNodesComboBox_Loaded", ex.Message);
            }
        }

        /// <summary>
        /// Steps up one level in the trail rather than through history. For the file-share model,
        /// the entry before the tail is opened through NodeButton_Clicked. Example: with a trail
        /// C:\, C:\Data, C:\Data\Logs, it opens C:\Data. A single-entry trail returns early.
        /// </summary>
        private void Backbtn_Clicked(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowBreadCrumbListView();
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    if (viewModel.BreadCrumbTreeItems.Count == 1)
                        return;
                    BreadCrumbTreeItemDataModel item = viewModel.BreadCrumbTreeItems[viewModel.BreadCrumbTreeItems.Count - 2];
                    if (item != null)
                    {
                        NodeButton_Clicked(item);
                    }
                }
                else
                {
                    var sharePointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                    if (sharePointViewModel != null)
                    {
                        if (sharePointViewModel.SharePointBreadCrumbItems.Count == 1)
                            return;
                        // The entry before the tail is read only to check it is not null.
                        // NavigateSharePointParentItem then removes the tail itself and loads the
                        // new last entry.
                        SharePointBreadCrumbTreeItemDataModel spitem =
                            sharePointViewModel.SharePointBreadCrumbItems[
                                sharePointViewModel.SharePointBreadCrumbItems.Count - 2];
                        if (spitem != null)
                        {
                            NavigateSharePointParentItem();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "Backbtn_Clicked", ex.Message);
            }
        }

        /// <summary>
        /// Moves back through the navigation history, for either view model. A history with one
        /// entry returns at once. Forward is always enabled after a step back.
        /// </summary>
        private void NavigationBackBtn_Clicked(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowBreadCrumbListView();
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    if (viewModel.NavigationStackContainer.NavigationStackItems.Count == 1)
                        return;
                    // NavigationIndex is read, then decremented, and the entry shown is the old
                    // value minus 2. Example: an index of 3 is stored as 2, entry 1 is shown, and
                    // back stays enabled. An index of 2 is stored as 1, entry 0 is shown, and back
                    // is disabled.
                    var index = viewModel.NavigationStackContainer.NavigationIndex--;
                    index -= 2;
                    if (index <= 0)
                    {
                        index = 0;
                        backBtn.IsEnabled = false;
                    }
                    else
                    {
                        backBtn.IsEnabled = true;
                    }
                    forwardBtn.IsEnabled = true;
                    List<BreadCrumbTreeItemDataModel> items = viewModel.NavigationStackContainer.NavigationStackItems[index];
                    if (items != null)
                    {
                        NavigateStackItems(items);
                    }
                }
                else
                {
                    // Same index arithmetic for SharePoint, but the button states go to
                    // BackButtonEnable and ForwardButtonEnable, which
                    // AssignSharePointBreadCrumbResources binds to the buttons.
                    var sharePointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                    if (sharePointViewModel != null)
                    {
                        if (sharePointViewModel.NavigationStackContainer.NavigationStackItems.Count == 1)
                            return;
                        var index = sharePointViewModel.NavigationStackContainer.NavigationIndex--;
                        index -= 2;
                        if (index <= 0)
                        {
                            index = 0;
                            sharePointViewModel.BackButtonEnable = false;
                        }
                        else
                        {
                            sharePointViewModel.BackButtonEnable = true;
                        }
                        sharePointViewModel.ForwardButtonEnable = true;
                        List<SharePointBreadCrumbTreeItemDataModel> items = sharePointViewModel.NavigationStackContainer.NavigationStackItems[index];
                        if (items != null)
                        {
                            NavigateSharePointStackItems(items);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigationBackBtn_Clicked", ex.Message);
            }
        }

        /// <summary>
        /// Moves forward through history. Back is enabled first. When NavigationIndex equals the
        /// history count there is nothing ahead, so forward is disabled and nothing navigates.
        /// </summary>
        private void ForwardBtn_Clicked(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowBreadCrumbListView();
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    backBtn.IsEnabled = true;
                    if (viewModel.NavigationStackContainer.NavigationIndex == viewModel.NavigationStackContainer.NavigationStackItems.Count)
                    {
                        forwardBtn.IsEnabled = false;
                        return;
                    }
                    // Postfix increment: the entry shown is at the old index, and the index then
                    // advances. Example: with 3 entries and index 2, entry 2 is shown and the
                    // index becomes 3; the next click disables forward.
                    var i = viewModel.NavigationStackContainer.NavigationIndex++;
                    List<BreadCrumbTreeItemDataModel> items = viewModel.NavigationStackContainer.NavigationStackItems[i];
                    if (items != null)
                    {
                        NavigateStackItems(items);
                    }
                }
                else
                {
                    var sharePointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                    if (sharePointViewModel != null)
                    {
                        sharePointViewModel.BackButtonEnable = true;
                        if (sharePointViewModel.NavigationStackContainer.NavigationIndex == sharePointViewModel.NavigationStackContainer.NavigationStackItems.Count)
                        {
                            sharePointViewModel.ForwardButtonEnable = false;
                            return;
                        }
                        var i = sharePointViewModel.NavigationStackContainer.NavigationIndex++;
                        List<SharePointBreadCrumbTreeItemDataModel> items = sharePointViewModel.NavigationStackContainer.NavigationStackItems[i];
                        if (items != null)
                        {
                            NavigateSharePointStackItems(items);
                        }
                        sharePointViewModel.BackButtonEnable = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "ForwardBtn_Clicked", ex.Message);
            }
        }

        /// <summary>
        /// Replays one history entry. Its last item becomes current, the trail is rebuilt from the
        /// whole item list on a background task, and the main list navigates to that last item by
        /// category.
        /// </summary>
        private void NavigateStackItems(List<BreadCrumbTreeItemDataModel> items)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    viewModel.CurrentbreadCrumbTreeItem = items.LastOrDefault();
                    BreadCrumbTreeItemDataModel item = items.LastOrDefault();
                    Task.Run(() => viewModel.EnumurateNavigationStackItems(items));
                    if (item.BreadCrumbCategory == FileShareCategory.LocalShare)
                    {
                        NavigateDirectoryToMainListView(item.FilePath);
                    }
                    else if (item.BreadCrumbCategory == FileShareCategory.NetworkShare)
                    {
                        NavigateNetworkDirectoryToMainListView(item);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigateStackItems", ex.Message);
            }
        }
        /// <summary>
        /// Handles a click on a suggestion row whose Border Tag holds the path string. It takes the
        /// same steps as AutoFillItem_Selected(string), except that the back and forward buttons
        /// are left as they are. Blank paths are ignored.
        /// </summary>
        private void autoFillListView_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    var border = sender as Border;
                    var path = border.Tag as string;
                    if (string.IsNullOrWhiteSpace(path))
                        return;
                    viewModel.AddAutoFillItem(path);
                    breadCrumbItemsSp.Visibility = Visibility.Visible;
                    breadCrumbItemsListView.Visibility = Visibility.Visible;
                    rootNodesComboBox.Visibility = Visibility.Visible;
                    iconImage.Visibility = Visibility.Visible;
                    breadCrumbItemsListView.Focus();
                    Task.Run(() => viewModel.EnumurateBreadCrumbItems(path));
                    autoFillPopup.IsOpen = false;
                    NavigateDirectoryToMainListView(path);
                    viewModel.AutoFillTextBoxValue = string.Empty;
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "BreadCrumbControl", "autoFillListView_MouseLeftButtonDown", ex.Message);
            }
        }

        /// <summary>
        /// Return commits the highlighted suggestion, if there is one. Escape returns to text-entry
        /// mode and gives focus back to the box. Other keys are ignored.
        /// </summary>
        private void autoFillListView_KeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == System.Windows.Input.Key.Return)
            {
                var item = autoFillListView.SelectedItem as string;
                if (!string.IsNullOrWhiteSpace(item))
                {
                    AutoFillItem_Selected(item);
                    return;
                }

            }
            else if (e.Key == System.Windows.Input.Key.Escape)
            {
                ShowBreadCrumbItems();
                tailTextBox.Focus();
            }
        }

        /// <summary>
        /// Public wrapper that awaits the view model's AddNavigationStackItems. Because it is async
        /// void, callers continue before it finishes, and its exceptions are only logged here.
        /// </summary>
        public async void AddNavigationStackItems()
        {
            try
            {
                var viewModel = this.DataContext as BreadCrumbTreeItem;
                if (viewModel != null)
                {
                    await viewModel.AddNavigationStackItems();
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "AddNavigationStackItems", ex.Message);
            }
        }
        /// <summary>
        /// Decides whether typed text may be navigated to. Blank text is rejected. Text starting
        /// with DOUBLE_BACKWARD_SLASH, NETWORK_ADDRESS or NETWORK is accepted without further
        /// checks. Anything else must be a directory according to FileSystemInfoCache. Any
        /// exception is logged and treated as a path that does not exist.
        /// </summary>
        private bool CheckPathExists(string itemPath)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(itemPath))
                    return false;
                if (itemPath.StartsWith(Constants.DOUBLE_BACKWARD_SLASH))
                    return true;
                if (itemPath.StartsWith(Constants.NETWORK_ADDRESS) || itemPath.StartsWith(Constants.NETWORK))
                    return true;
                var item = new FileSystemInfoCache(itemPath, System.IO.FileAttributes.Normal);
                return item.IsDirectory;
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "BreadCrumbControl", "CheckPathExists", ex.Message);
            }
            return false;
        }
        #endregion

        #region SharePoint


        //Assign Image and Binding Properties for SharePoint BreadCrumb
        public void LoadSharePointBreadCrumb()
        {
            try
            {
                // Clears the file-share bindings, then disables both history buttons.
                // AssignSharePointBreadCrumbResources afterwards binds their IsEnabled to the view
                // model, which controls them from then on.
                ClearResources();
                backBtn.IsEnabled = false;
                forwardBtn.IsEnabled = false;
                AssignSharePointBreadCrumbResources();
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "LoadSharePointBreadCrumb", ex.Message);
            }
        }

        /// <summary>
        /// Switches the visuals to SharePoint mode. The typed-path box is disabled and collapsed,
        /// so OptionsBtn_Clicked cannot open text entry. The icon, root combo and trail bind to
        /// SharePointIcon, SharePointRootItems and SharePointBreadCrumbItems.
        /// </summary>
        private void AssignSharePointBreadCrumbResources()
        {
            try
            {
                tailTextBox.IsEnabled = false;
                tailTextBox.Visibility = Visibility.Collapsed;
                backBtn.SetBinding(IsEnabledProperty, new System.Windows.Data.Binding("BackButtonEnable"));

                forwardBtn.SetBinding(IsEnabledProperty, new System.Windows.Data.Binding("ForwardButtonEnable"));

                iconImage.SetBinding(Image.SourceProperty, new System.Windows.Data.Binding("SharePointIcon"));
                rootNodesComboBox.Style = this.FindResource("SharePointRootNodesComboBox") as Style;
                rootNodesComboBox.SetBinding(ComboBox.ItemsSourceProperty, new System.Windows.Data.Binding("SharePointRootItems"));
                breadCrumbItemsListView.Style = this.FindResource("SharePointBreadCrumbItemsListView") as Style;
                breadCrumbItemsListView.ItemContainerStyle = this.FindResource("BreadCrumbItemsListViewItemContainerStyle") as Style;
                breadCrumbItemsListView.SetBinding(ListView.ItemsSourceProperty, new System.Windows.Data.Binding("SharePointBreadCrumbItems"));
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "AssignSharePointBreadCrumbResources", ex.Message);
            }
        }

        /// <summary>
        /// The item from the Tag becomes current before RemoveTail runs. The explorer list loads
        /// only after RemoveTail's task completes, so it reads the CurrentBreadCrumbItem set by
        /// this click. If the Tag holds another type, the tail is still removed and the list
        /// reloaded.
        /// </summary>
        private async void SharePointNodeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var button = sender as System.Windows.Controls.Button;
                if (button != null)
                {
                    var item = button.Tag as SharePointBreadCrumbTreeItemDataModel;
                    if (item != null)
                        NodeButton_Clicked(item);
                    await RemoveTail();
                    LoadMainExplorerList();
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NodeButton_Click", ex.Message);
            }
        }

        /// <summary>
        /// Checking a SharePoint combo node only changes the current item. Unlike the node clicks,
        /// it neither trims the trail nor reloads the explorer.
        /// </summary>
        private void SharePointComboNodeButton_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                var imageButton = sender as System.Windows.Controls.Primitives.ToggleButton;
                if (imageButton != null)
                {
                    var item = imageButton.Tag as SharePointBreadCrumbTreeItemDataModel;
                    if (item != null)
                    {
                        NodeButton_Clicked(item);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "SharePointComboNodeButton_Click", ex.Message);
            }
        }

        /// <summary>
        /// Copies the current trail item into a SharePointItemModel; users show their UserName,
        /// other items their DisplayName. ExplorerCategory then chooses the online or on-premises
        /// explorer panel, and that panel's first child enumerates the item. Nothing happens unless
        /// ExplorerVM and its ListViewModel are both set.
        /// </summary>
        private void LoadMainExplorerList()
        {
            try
            {
                var sharepointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                if (sharepointViewModel != null && sharepointViewModel.ExplorerVM != null && sharepointViewModel.ExplorerVM.ListViewModel != null)
                {
                    SharePointBreadCrumbTreeItemDataModel item = sharepointViewModel.CurrentBreadCrumbItem;
                    SharePointItemModel listItem = new SharePointItemModel
                    {
                        DisplayName = item.ItemCategory == SharePointItemCategory.User ? item.UserName : item.DisplayName,
                        InternalName = item.InternalName,
                        Icon = item.Icon,
                        SiteUrl = item.SiteUrl,
                        ServerRelativeUrl = item.ServerRelativeUrl,
                        ItemCategory = item.ItemCategory,
                        UniqID = item.UniqID,
                        ListGuid = item.ListGuid,
                        UserID = item.UserID,
                        UserName = item.UserName,
                        LoginName = item.LoginName,
                        PersonalUrl = item.PersonalUrl
                    };

                    var viewModel = sharepointViewModel.ExplorerVM.ListViewModel;
                    var explorer = sharepointViewModel.ExplorerVM.ListViewModel.MainViewModel.ExplorerView;
                    if (viewModel.ExplorerCategory == SharePointExplorerCategory.Office365)
                    {
                        var onpremExplorer = explorer.SharePointOnlineExplorer.Children[0] as SharePointExplorer;
                        onpremExplorer.ExplorerVM.EnumurateCurrentSharePointItem(listItem);
                    }
                    else
                    {
                        var onpremExplorer = explorer.SharePointOnPremisesExplorer.Children[0] as SharePointExplorer;
                        onpremExplorer.ExplorerVM.EnumurateCurrentSharePointItem(listItem);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "LoadMainExplorerList", ex.Message);
            }
        }

        //Navigate Main Explorer List View
        private void LoadNavigationMainExplorerList()
        {
            try
            {
                // Builds the same item as LoadMainExplorerList but calls NavigateSharePointItem
                // instead of EnumurateCurrentSharePointItem. SharePointOptionsBtn_Clicked uses it
                // for non-site items, and SharePointNodeBorder_Click uses it after trimming the
                // trail.
                var sharepointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                if (sharepointViewModel != null && sharepointViewModel.ExplorerVM != null && sharepointViewModel.ExplorerVM.ListViewModel != null)
                {
                    SharePointBreadCrumbTreeItemDataModel item = sharepointViewModel.CurrentBreadCrumbItem;
                    SharePointItemModel listItem = new SharePointItemModel
                    {
                        DisplayName = item.ItemCategory == SharePointItemCategory.User ? item.UserName : item.DisplayName,
                        InternalName = item.InternalName,
                        Icon = item.Icon,
                        SiteUrl = item.SiteUrl,
                        ServerRelativeUrl = item.ServerRelativeUrl,
                        ItemCategory = item.ItemCategory,
                        UniqID = item.UniqID,
                        ListGuid = item.ListGuid,
                        UserID = item.UserID,
                        UserName = item.UserName,
                        LoginName = item.LoginName,
                        PersonalUrl = item.PersonalUrl
                    };

                    var viewModel = sharepointViewModel.ExplorerVM.ListViewModel;
                    var explorer = sharepointViewModel.ExplorerVM.ListViewModel.MainViewModel.ExplorerView;
                    if (viewModel.ExplorerCategory == SharePointExplorerCategory.Office365)
                    {
                        var onpremExplorer = explorer.SharePointOnlineExplorer.Children[0] as SharePointExplorer;
                        onpremExplorer.ExplorerVM.NavigateSharePointItem(listItem);
                    }
                    else
                    {
                        var onpremExplorer = explorer.SharePointOnPremisesExplorer.Children[0] as SharePointExplorer;
                        onpremExplorer.ExplorerVM.NavigateSharePointItem(listItem);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "LoadNavigationMainExplorerList", ex.Message);
            }
        }

        /// <summary>
        /// Entries whose RootCategory is not Other go straight to NavigateSharePointRootItem. For
        /// Other entries, AddSharePointItems is awaited first, so the view model's addition
        /// finishes before the item becomes current. A Site item then enumerates through
        /// LoadMainExplorerList; any other category navigates through
        /// LoadNavigationMainExplorerList.
        /// </summary>
        private async void SharePointOptionsBtn_Clicked(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var border = sender as Border;
                if (border != null)
                {
                    var item = border.Tag as SharePointBreadCrumbTreeItemDataModel;
                    if (item != null)
                    {
                        if (item.RootCategory == RootItemCategory.Other)
                        {
                            await AddSharePointItems();
                            NodeButton_Clicked(item);
                            if (item.ItemCategory == SharePointItemCategory.Site)
                            {
                                LoadMainExplorerList();
                            }
                            else
                            {
                                LoadNavigationMainExplorerList();
                            }
                        }
                        else
                        {
                            NavigateSharePointRootItem(item);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "SharePointOptionsBtn_Clicked", ex.Message);
            }
        }

        private async void SharePointNodeBorder_Click(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var border = sender as Border;
                if (border != null)
                {
                    // The clicked entry becomes current first, then the tail is trimmed to it and
                    // the explorer list follows.
                    var item = border.Tag as SharePointBreadCrumbTreeItemDataModel;
                    if (item != null)
                        NodeButton_Clicked(item);
                    await RemoveTail();
                    // Navigation uses NavigateSharePointItem here. SharePointNodeButton_Click
                    // follows the same order but enumerates with EnumurateCurrentSharePointItem.
                    LoadNavigationMainExplorerList();
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NodeButton_Click", ex.Message);
            }
        }

        /// <summary>
        /// SharePoint overload, chosen by the argument's static type. It only stores the item as
        /// CurrentBreadCrumbItem, which the explorer-loading methods read later.
        /// </summary>
        private void NodeButton_Clicked(SharePointBreadCrumbTreeItemDataModel item)
        {
            try
            {
                var sharepointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                if (sharepointViewModel != null)
                {
                    sharepointViewModel.CurrentBreadCrumbItem = item;
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NodeButton_Clicked", ex.Message);
            }
        }

        /// <summary>
        /// Same width test as SetSize, for SharePoint. An overflowing trail asks for
        /// ChangeRootComboItems; otherwise the root combo entries are enumerated again. Each runs
        /// on a background task.
        /// </summary>
        private void SharePointRootNodesComboBox_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (breadCrumbItemsSp != null && breadCrumbItemsListView != null)
                {
                    var sharepointViewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                    if (sharepointViewModel != null)
                    {
                        var actualWidth = breadCrumbItemsListView.ActualWidth;

                        var parentActualWidth = (breadCrumbItemsSp.ActualWidth - 20);

                        if (actualWidth >= parentActualWidth)
                        {
                            Task.Run(() => sharepointViewModel.ChangeRootComboItems());
                        }
                        else
                        {
                            Task.Run(() => sharepointViewModel.EnumurateRootComboItems());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "SetSize", ex.Message);
            }
        }

        /// <summary>
        /// Replays the root items from the first one through the clicked one. Example: with
        /// RootItems A, B, C, D and a click on C, the list is A, B, C. The view model navigates
        /// that list in the background while C loads in the explorer. This copy does not set UniqID
        /// or ListGuid. Office365 explorers use NavigateByBreadCrumb; others use
        /// LoadExistingOnPremisesItems.
        /// </summary>
        private void NavigateSharePointRootItem(SharePointBreadCrumbTreeItemDataModel rootItem)
        {
            try
            {
                var viewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                if (viewModel != null)
                {
                    int selectedIndex = viewModel.RootItems.IndexOf(rootItem);
                    // For a non-empty list, IndexOf of the first element is 0, so the loop starts
                    // at the beginning.
                    int firstIndex = viewModel.RootItems.IndexOf(viewModel.RootItems.FirstOrDefault());
                    var items = new List<SharePointBreadCrumbTreeItemDataModel>();
                    for (int index = firstIndex; index <= selectedIndex; index++)
                    {
                        items.Add(viewModel.RootItems[index]);
                    }
                    Task.Run(() => viewModel.NavigateStackItems(items));
                    SharePointBreadCrumbTreeItemDataModel item = items.LastOrDefault();
                    SharePointItemModel listItem = new SharePointItemModel
                    {
                        DisplayName = item.ItemCategory == SharePointItemCategory.User ? item.UserName : item.DisplayName,
                        InternalName = item.InternalName,
                        Icon = item.Icon,
                        SiteUrl = item.SiteUrl,
                        ServerRelativeUrl = item.ServerRelativeUrl,
                        ItemCategory = item.ItemCategory,
                        UserID = item.UserID,
                        UserName = item.UserName,
                        LoginName = item.LoginName,
                        PersonalUrl = item.PersonalUrl
                    };
                    if (viewModel.ExplorerVM.ListViewModel.ExplorerCategory == SharePointExplorerCategory.Office365)
                    {
                        viewModel.ExplorerVM.ListViewModel.NavigateByBreadCrumb(listItem);
                    }
                    else
                    {
                        viewModel.ExplorerVM.ListViewModel.LoadExistingOnPremisesItems(listItem);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigateSharePointRootItem", ex.Message);
            }
        }

        /// <summary>
        /// Replays one SharePoint history entry. The view model navigates the whole list in the
        /// background. The last item, copied with ListGuid and UniqID, is then enumerated by the
        /// online explorer's first child for Office365, or loaded through
        /// LoadExistingOnPremisesItems otherwise.
        /// </summary>
        private void NavigateSharePointStackItems(List<SharePointBreadCrumbTreeItemDataModel> items)
        {
            try
            {
                var viewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                if (viewModel != null)
                {
                    Task.Run(() => viewModel.NavigateStackItems(items));
                    SharePointBreadCrumbTreeItemDataModel item = items.LastOrDefault();
                    SharePointItemModel listItem = new SharePointItemModel
                    {
                        DisplayName = item.ItemCategory == SharePointItemCategory.User ? item.UserName : item.DisplayName,
                        InternalName = item.InternalName,
                        Icon = item.Icon,
                        SiteUrl = item.SiteUrl,
                        ServerRelativeUrl = item.ServerRelativeUrl,
                        ItemCategory = item.ItemCategory,
                        ListGuid = item.ListGuid,
                        UniqID = item.UniqID,
                        UserID = item.UserID,
                        UserName = item.UserName,
                        LoginName = item.LoginName,
                        PersonalUrl = item.PersonalUrl
                    };
                    if (viewModel.ExplorerVM.ListViewModel.ExplorerCategory == SharePointExplorerCategory.Office365)
                    {
                        var explorer = viewModel.ExplorerVM.ListViewModel.MainViewModel.ExplorerView;
                        var onlineExplorer = explorer.SharePointOnlineExplorer.Children[0] as SharePointExplorer;
                        onlineExplorer.ExplorerVM.EnumurateCurrentSharePointItem(listItem);
                    }
                    else
                    {
                        viewModel.ExplorerVM.ListViewModel.LoadExistingOnPremisesItems(listItem);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigateSharePointStackItems", ex.Message);
            }
        }

        /// <summary>
        /// Steps up one SharePoint level. The count is read from a copy, then the tail is removed
        /// from the bound SharePointBreadCrumbItems collection and the new last item is loaded.
        /// Example: Site, Library, Folder becomes Site, Library, and Library is loaded. With one
        /// item or none, nothing changes.
        /// </summary>
        private void NavigateSharePointParentItem()
        {
            try
            {
                var viewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                if (viewModel != null)
                {
                    var items = new List<SharePointBreadCrumbTreeItemDataModel>(viewModel.SharePointBreadCrumbItems);
                    if (items.Count > 1)
                    {
                        SharePointBreadCrumbTreeItemDataModel item = items.LastOrDefault();
                        viewModel.SharePointBreadCrumbItems.Remove(item);
                        items = new List<SharePointBreadCrumbTreeItemDataModel>(viewModel.SharePointBreadCrumbItems);
                        item = items.LastOrDefault();
                        SharePointItemModel listItem = new SharePointItemModel
                        {
                            DisplayName = item.ItemCategory == SharePointItemCategory.User ? item.UserName : item.DisplayName,
                            InternalName = item.InternalName,
                            Icon = item.Icon,
                            SiteUrl = item.SiteUrl,
                            ServerRelativeUrl = item.ServerRelativeUrl,
                            ItemCategory = item.ItemCategory,
                            UserID = item.UserID,
                            UserName = item.UserName,
                            LoginName = item.LoginName,
                            PersonalUrl = item.PersonalUrl
                        };
                        if (viewModel.ExplorerVM.ListViewModel.ExplorerCategory == SharePointExplorerCategory.Office365)
                        {
                            var explorer = viewModel.ExplorerVM.ListViewModel.MainViewModel.ExplorerView;
                            var onlineExplorer = explorer.SharePointOnlineExplorer.Children[0] as SharePointExplorer;
                            onlineExplorer.ExplorerVM.EnumurateCurrentSharePointItem(listItem);
                        }
                        else
                        {
                            viewModel.ExplorerVM.ListViewModel.LoadExistingOnPremisesItems(listItem);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "NavigateSharePointStackItems", ex.Message);
            }
        }

        /// <summary>
        /// Runs on a thread-pool task. DataContext belongs to the UI thread, so it is read through
        /// the application dispatcher; the BeginInvoke operation is awaited so that viewModel is
        /// set before the null test. RemoveBreadCrumbTail is then awaited. Errors are caught and
        /// logged inside, so they do not fault the returned task.
        /// </summary>
        private Task RemoveTail()
        {
            return Task.Run(async () =>
            {
                try
                {
                    SharePointBreadCrumbControlViewModel viewModel = null;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        viewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                    }));
                    if (viewModel != null)
                        await viewModel.RemoveBreadCrumbTail();
                }
                catch (Exception ex)
                {
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "RemoveTail", ex.Message);
                }
            });
        }

        /// <summary>
        /// Uses the same dispatcher pattern as RemoveTail, then awaits the view model's
        /// AddSingleSharePointItem.
        /// </summary>
        private Task AddSharePointItems()
        {
            return Task.Run(async () =>
            {
                try
                {
                    SharePointBreadCrumbControlViewModel viewModel = null;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        viewModel = this.DataContext as SharePointBreadCrumbControlViewModel;
                    }));
                    if (viewModel != null)
                        await viewModel.AddSingleSharePointItem();
                }
                catch (Exception ex)
                {
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "BreadCrumbControl", "AddSharePointItem", ex.Message);
                }
            });
        }

        #endregion

        /// <summary>
        /// Checking the options toggle enters text-entry mode. Unlike OptionsBtn_Clicked, it does
        /// not check whether the text box is enabled.
        /// </summary>
        private void optionsUpBtn_Checked(object sender, EventArgs e)
        {
            ShowBreadCrumbItems();
        }

        /// <summary>
        /// Unchecking returns to the trail view. ShowBreadCrumbListView does this only when the
        /// trail was collapsed.
        /// </summary>
        private void Unchecked_Event(object sender, EventArgs e)
        {
            ShowBreadCrumbListView();
        }
    }
}
