/*
 * Code-behind for a WPF view that edits user mappings. It forwards UI events (list selection,
 * toggle clicks, border clicks) to the UserMappingViewModel held in DataContext, and it loads user
 * and group names from dialogs into the view model's SourceItemChildren or TargetItemChildren
 * collections. Each loaded name becomes a UserMappingSourceChildrenItem whose source and target
 * names are equal and whose group label depends on which list it came from. A name is skipped when
 * an entry with the same name and label already exists, compared case-insensitively. Handlers that
 * edit mapping data set the public _isTemplateUpdated flag, and several handlers log caught
 * exceptions instead of letting them propagate.
 */
#region Using Directives

using DockitControls.Model;
using DockitControls.ViewModel;
using UserMappingSourceChildrenItem = Pelvera.DocKIT.UX.ViewModel.UserMappingSourceChildrenItem;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using MessageBox = System.Windows.Forms.MessageBox;

#endregion



namespace DockitControls.Views
{
    /// <summary>
    /// Interaction logic for UserMappingView.xaml
    /// </summary>
    public partial class UserMappingView
    {

        /// <summary>
        /// Set to true by the mapping-editing handlers below; nothing in this class sets it back to
        /// false, so once set it stays true for the life of the view.
        /// </summary>
        public bool _isTemplateUpdated;

        #region Constructor


        /// <summary>
        /// Constructor
        /// </summary>
        public UserMappingView()
        {
            // Loads the XAML; named elements such as UserMappingListView and resources such as
            // TargetComboValueCollection exist only after this call.
            InitializeComponent();
        }
        #endregion

        /// <summary>
        /// Accepts every item, so a CollectionViewSource using this handler passes its whole source
        /// through unfiltered.
        /// </summary>
        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        /// <summary>
        /// Same as the handler above: every item is accepted.
        /// </summary>
        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }
        private void UserMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Selection can change to nothing, for example when the list is cleared; returning
                // early keeps the view model from being asked to select null.
                if (UserMappingListView == null || UserMappingListView.SelectedItem == null) return;
                var vm = DataContext as UserMappingViewModel;
                if (vm != null)
                {
                    // If the selected item is not a UserMappingModel, the cast yields null and
                    // that null is passed on.
                    vm.ChangeSelectedItem(UserMappingListView.SelectedItem as UserMappingModel);
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(GetType().Name, "UserMappingListView_SelectionChanged", ex.Message);
            }
        }

        private void Combotb_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The flag is set before the sender and Tag checks, so even a click that reaches
                // no view model call marks the template as updated.
                _isTemplateUpdated = true;
                var toggle = sender as ToggleButton;
                if (toggle != null)
                {
                    // Tag carries the row's data item; only a UserMappingModel is handed to
                    // EnumurateSourceChildren.
                    var childItem = toggle.Tag as UserMappingModel;
                    if (childItem != null)
                    {
                        (DataContext as UserMappingViewModel).EnumurateSourceChildren(childItem);
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(GetType().Name, "Combotb_Click", ex.Message);
            }
        }

        /// <summary>
        /// Shows the site-load dialog modally and, on OK, copies the three lists that
        /// LoadTargetUser puts into a RoleGroup into TargetItemChildren, one group label per list;
        /// shared by Button_Click and TargetLoad_Click.
        /// </summary>
        private void LoadTargetUsersFromSiteCollection()
        {
            try
            {
                _isTemplateUpdated = true;
                var loadUsersDialog = new Pelvera.Dockit.UIManagement.Dialogs.LoadFromSPDialog(true, false);
                // The dialog is a Windows Forms dialog, so its result is compared with the Windows
                // Forms DialogResult; Cancel leaves the collections unchanged.
                if (loadUsersDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    var groups = new Pelvera.Dockit.UIManagement.Dialogs.RoleGroup();
                    try
                    {
                        var mappingPropertyCollection = new Pelvera.Dockit.UIManagement.Dialogs.MappingCollection();
                        // groups is passed by ref, so LoadTargetUser may fill it or replace it
                        // with another instance; the loops read whatever it holds afterwards.
                        mappingPropertyCollection.LoadTargetUser(loadUsersDialog, ref groups);


                        // Entries from FirstGroup are labelled "Domain Users"; each entry's
                        // ToString becomes both the source and the target name.
                        foreach (var loadusers in groups.FirstGroup)
                        {

                            UserMappingViewModel vm = DataContext as UserMappingViewModel;
                            var sourceItem = new UserMappingSourceChildrenItem();
                            sourceItem.SourceGroup = "Domain Users";
                            sourceItem.TargetGroup = "Domain Users";
                            sourceItem.SourceName = loadusers.ToString();
                            sourceItem.TargetName = loadusers.ToString();

                            // Matches on name and label together, ignoring case. If
                            // TargetItemChildren already has "Admins" under "Other Groups", then
                            // "ADMINS" from ThirdGroup is skipped, but "Admins" from SecondGroup
                            // is added because its label differs. Each add happens before the next
                            // check, so repeats within one batch are also dropped.
                            if (vm.TargetItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                vm.TargetItemChildren.Add(sourceItem);
                            }
                        }
                        // Entries from SecondGroup are labelled "SharePoint Group" and checked for
                        // duplicates the same way.
                        foreach (var loadusers in groups.SecondGroup)
                        {

                            UserMappingViewModel vm = DataContext as UserMappingViewModel;
                            var sourceItem = new UserMappingSourceChildrenItem();
                            sourceItem.SourceGroup = "SharePoint Group";
                            sourceItem.TargetGroup = "SharePoint Group";
                            sourceItem.SourceName = loadusers.ToString();
                            sourceItem.TargetName = loadusers.ToString();

                            if (vm.TargetItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                vm.TargetItemChildren.Add(sourceItem);
                            }
                        }
                        // Entries from ThirdGroup are labelled "Other Groups".
                        foreach (var loadusers in groups.ThirdGroup)
                        {

                            UserMappingViewModel vm = DataContext as UserMappingViewModel;
                            var sourceItem = new UserMappingSourceChildrenItem();
                            sourceItem.SourceGroup = "Other Groups";
                            sourceItem.TargetGroup = "Other Groups";
                            sourceItem.SourceName = loadusers.ToString();
                            sourceItem.TargetName = loadusers.ToString();

                            if (vm.TargetItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                vm.TargetItemChildren.Add(sourceItem);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // The inner catch logs failures while loading or adding entries; the outer
                        // catch below covers creating and showing the dialog. Both write the same
                        // method name to the log.
                        ActiveErrorLogWriter.WriteToLog(GetType().Name, "LoadTargetUsersFromSiteCollection", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(GetType().Name, "LoadTargetUsersFromSiteCollection", ex.Message);
            }
        }

        /// <summary>
        /// Re-runs the sort and filter of the TargetComboValueCollection view so the combo's item
        /// list reflects changed data; it is public so other code can trigger it.
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                // FindResource searches this element, its ancestors and the application resources,
                // and throws if the key is missing; that exception is caught and logged below.
                CollectionViewSource view = FindResource("TargetComboValueCollection") as CollectionViewSource;
                // The as-cast yields null when the resource exists but is not a
                // CollectionViewSource, and the method then does nothing.
                if (view == null) return;
                var collectionView = view.View;
                // View stays null until the CollectionViewSource has a Source, so there may be
                // nothing to refresh.
                if (collectionView != null)
                {
                    collectionView.Refresh();
                }
            }
            catch (Exception exc)
            {
                ActiveErrorLogWriter.WriteToLog(GetType().Name, "CollectionViewSourceRefresh", exc.Message);
            }
        }
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            LoadTargetUsersFromSiteCollection();
        }

        /// <summary>
        /// A click on a source-side border passes the border's Tag item to ChangeSourceItemValue; a
        /// Tag of any other type is ignored.
        /// </summary>
        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                var bd = sender as Border;
                if (bd != null)
                {
                    var childItem = bd.Tag as UserMappingSourceChildrenItem;
                    if (childItem != null)
                    {
                        (DataContext as UserMappingViewModel).ChangeSourceItemValue(childItem);
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(GetType().Name, "Bd_MouseLeftButtonDown", ex.Message);
            }
        }

        private void SourceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // TextChanged fires for text set through binding as well as typing, so filling the box
            // with data can also set the flag.
            _isTemplateUpdated = true;
        }

        /// <summary>
        /// Target-side counterpart of Bd_MouseLeftButtonDown: it passes the border's Tag item to
        /// ChangeTargetItemValue.
        /// </summary>
        private void targetItemBDR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                var bd = sender as Border;
                if (bd != null)
                {
                    var childItem = bd.Tag as UserMappingSourceChildrenItem;
                    if (childItem != null)
                    {
                        (DataContext as UserMappingViewModel).ChangeTargetItemValue(childItem);
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(GetType().Name, "targetItemBDR_MouseLeftButtonDown", ex.Message);
            }
        }

        /// <summary>
        /// Loads source users into SourceItemChildren. When TemplateType is 0, names come from the
        /// network dialog; any other value uses the same site dialog and three-list path as target
        /// loading.
        /// </summary>
        private void SourceLoad_Click(object sender, RoutedEventArgs e)
        {
            _isTemplateUpdated = true;
            UserMappingViewModel vm = DataContext as UserMappingViewModel;
            if (vm.TemplateType == 0)
            {
                var fileNames = new List<string>();
                // fileNames is given to the dialog and read after it closes, so the names added to
                // that list by the dialog are the ones loaded.
                var loadUsersDialog = new Pelvera.Dockit.UIManagement.Dialogs.LoadFromNetworkDialogWPF(fileNames, true);
                // Both OK and at least one name are required; OK with an empty list adds nothing.
                if (loadUsersDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK && fileNames.Count > 0)
                {
                    foreach (string loadusers in fileNames)
                    {
                        var sourceItem = new UserMappingSourceChildrenItem();
                        // Every name from the network dialog is labelled "Domain Users".
                        sourceItem.SourceGroup = "Domain Users";
                        sourceItem.TargetGroup = "Domain Users";
                        sourceItem.SourceName = loadusers.ToString();
                        sourceItem.TargetName = loadusers.ToString();

                        // The duplicate check runs against SourceItemChildren and compares name
                        // and label, ignoring case.
                        if (vm.SourceItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                        {
                            vm.SourceItemChildren.Add(sourceItem);
                        }
                    }
                }
            }
            else
            {
                var loadUsersDialog = new Pelvera.Dockit.UIManagement.Dialogs.LoadFromSPDialog(true, false);
                if (loadUsersDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    var groups = new Pelvera.Dockit.UIManagement.Dialogs.RoleGroup();
                    try
                    {
                        var mappingPropertyCollection = new Pelvera.Dockit.UIManagement.Dialogs.MappingCollection();
                        // Same loading call as target loading; only the destination collection
                        // differs.
                        mappingPropertyCollection.LoadTargetUser(loadUsersDialog, ref groups);


                        // FirstGroup, SecondGroup and ThirdGroup map to the labels "Domain Users",
                        // "SharePoint Group" and "Other Groups", as on the target side.
                        foreach (var loadusers in groups.FirstGroup)
                        {
                            
                            UserMappingViewModel vmFG = DataContext as UserMappingViewModel;
                            var sourceItem = new UserMappingSourceChildrenItem();
                            sourceItem.SourceGroup = "Domain Users";
                            sourceItem.TargetGroup = "Domain Users";
                            sourceItem.SourceName = loadusers.ToString();
                            sourceItem.TargetName = loadusers.ToString();

                            if (vmFG.SourceItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                vmFG.SourceItemChildren.Add(sourceItem);
                            }
                        }
                        foreach (var loadusers in groups.SecondGroup)
                        {
                            
                            UserMappingViewModel vmSG = DataContext as UserMappingViewModel;
                            var sourceItem = new UserMappingSourceChildrenItem();
                            sourceItem.SourceGroup = "SharePoint Group";
                            sourceItem.TargetGroup = "SharePoint Group";
                            sourceItem.SourceName = loadusers.ToString();
                            sourceItem.TargetName = loadusers.ToString();

                            if (vmSG.SourceItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                vmSG.SourceItemChildren.Add(sourceItem);
                            }
                        }
                        foreach (var loadusers in groups.ThirdGroup)
                        {
                            
                            UserMappingViewModel vmTG = DataContext as UserMappingViewModel;
                            var sourceItem = new UserMappingSourceChildrenItem();
                            sourceItem.SourceGroup = "Other Groups";
                            sourceItem.TargetGroup = "Other Groups";
                            sourceItem.SourceName = loadusers.ToString();
                            sourceItem.TargetName = loadusers.ToString();

                            if (vmTG.SourceItemChildren.Where(i => string.Equals(i.SourceName, sourceItem.SourceName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(i.SourceGroup, sourceItem.SourceGroup, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                vmTG.SourceItemChildren.Add(sourceItem);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Only failures after the dialog returns OK are caught here; the log entry
                        // uses the name "SourceLoadClick".
                        ActiveErrorLogWriter.WriteToLog(GetType().Name, "SourceLoadClick", ex.Message);
                    }
                }
            }
        }

        private void TargetLoad_Click(object sender, RoutedEventArgs e)
        {
            // Same action as Button_Click: load target users through
            // LoadTargetUsersFromSiteCollection.
            LoadTargetUsersFromSiteCollection();
        }

        private void ResetButton_Click(object sender, RoutedEventArgs e)
        {
        }
    }
}
