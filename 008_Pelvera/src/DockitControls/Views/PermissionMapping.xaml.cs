/*
 * Code-behind for the permission mapping view: it turns clicks, check box changes and load buttons
 * into calls on the PermissionMappingViewModel held in DataContext, and sets the public
 * _isTemplateUpdated flag whenever the user touches the template. The source load button picks a
 * dialog by template type. File-system templates use the network dialog; every other type uses
 * LoadFromSPDialog. Either way, the names it returns are appended to SourceChildren, skipping
 * case-insensitive duplicates. The target load button fills TargetChildren the same way and then
 * gives each permission item its own copy of that list. Exceptions in the handlers are caught and
 * written to the error log instead of propagating to WPF.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using DockitControls.Model;
using DockitControls.ViewModel;
using Pelvera.Dockit.UIManagement.Dialogs;
using System.Windows.Forms.Integration;

namespace DockitControls.Views
{
    /// <summary>
    /// Interaction logic for PermissionMapping.xaml
    /// </summary>
    public partial class PermissionMappingView : UserControl
    {
        /// <summary>
        /// Handlers in this class only ever set this to true, so it means "touched at least once
        /// since construction" to whoever reads it.
        /// </summary>
        public bool _isTemplateUpdated = false;
        public PermissionMappingView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Accepts every item, so the bound collection view shows its whole source; the other
        /// filter handlers in this class behave the same way.
        /// </summary>
        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void CollectionViewSource_Filter1(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void PermissionMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Each row grid carries its PermissionMappingModel in Tag, and a click passes that model
        /// to SelectedCurrentItemCommand. The flag is set before any type check, so a click counts
        /// as an update even when the sender, its Tag or DataContext does not match and nothing
        /// else happens.
        /// </summary>
        private void grdMain_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                Grid bd = sender as Grid;
                if (bd != null)
                {
                    var viewModel = this.DataContext as PermissionMappingViewModel;
                    var itemTag = bd.Tag as PermissionMappingModel;
                    if (viewModel != null && itemTag != null)
                        viewModel.SelectedCurrentItemCommand.Execute(itemTag);
                }
            }
            catch (Exception eX)
            {
                // Only the exception message is logged; the stack trace is not recorded.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.UniqueColumnValuesView_grdMain_MouseLeftButtonDown, eX.Message);
            }
        }

        /// <summary>
        /// The clicked border's Tag holds a SourcePermission, which is handed to
        /// ChangeSourcePermission; a Tag of any other type makes the click a no-op apart from the
        /// flag.
        /// </summary>
        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                Border bd = sender as Border;
                if (bd != null)
                {
                    var itemTag = bd.Tag as SourcePermission;
                    if (itemTag != null)
                    {
                        var viewModel = this.DataContext as PermissionMappingViewModel;
                        if (viewModel != null)
                            viewModel.ChangeSourcePermission(itemTag);
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.UniqueColumnValuesView_targetItemBDR_MouseLeftButtonDown, eX.Message);
            }
        }

        private void TargetTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _isTemplateUpdated = true;
        }
        /// <summary>
        /// IsDirty is set before ChangeTargetPermissionName runs, so the view model stays marked
        /// dirty even if the rename throws and the exception is logged here.
        /// </summary>
        private void ComboTargetItemCheckBox_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                var viewModel = this.DataContext as PermissionMappingViewModel;
                if (viewModel != null)
                {
                    viewModel.IsDirty = true;
                    viewModel.ChangeTargetPermissionName();
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.UniqueColumnValuesView_ComboTargetItemCheckBox_Click, eX.Message);
            }
        }

        private void Button_Click_1(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// Adds source entries chosen in a dialog to SourceChildren; entries already present are
        /// kept and never removed.
        /// </summary>
        private void SourceLoad_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                PermissionMappingViewModel viewModel = this.DataContext as PermissionMappingViewModel;
                // The template type decides the dialog: FileSystemPermissionMapping uses the
                // network dialog, and any other value goes to LoadFromSPDialog in the else branch.
                if (viewModel.TemplateType == TemplateType.FileSystemPermissionMapping)
                {
                    // The empty list goes to the dialog, and its contents are read only after an
                    // OK result, so every entry added below comes from the dialog.
                    List<string> localUserData = new List<string>();
                    LoadFromNetworkDialogWPF loadFromNetwork = new LoadFromNetworkDialogWPF(localUserData, false);
                    if (loadFromNetwork.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        if (localUserData.Count > 0)
                        {
                            foreach (var item in localUserData)
                            {
                                DockitControls.Model.SourcePermission soureceItem = new DockitControls.Model.SourcePermission();
                                soureceItem.Source = item.ToString();
                                soureceItem.SourceGroup = "Local Group";
                                // The duplicate test compares Source with invariant-culture,
                                // case-insensitive equality; if "Users" is already listed, a
                                // returned "USERS" is skipped.
                                if (viewModel.SourceChildren.Where(i => string.Equals(i.Source, soureceItem.Source, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                                {
                                    viewModel.SourceChildren.Add(soureceItem);
                                }

                            }
                        }
                        
                    }
                }
                else
                {
                    LoadFromSPDialog frm = new LoadFromSPDialog(true,false);
                    if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        // roleGroup is passed by ref to LoadTargetPermissions, and FirstGroup is
                        // read only afterwards from whatever object the call leaves in it.
                        RoleGroup roleGroup = new RoleGroup();
                        // The inner try logs load failures under their own location, apart from
                        // the outer handler; entries added before a failure stay in
                        // SourceChildren.
                        try
                        {
                            MappingCollection mapCollection = new MappingCollection();
                            mapCollection.LoadTargetPermissions(frm, ref roleGroup);

                            foreach (var sTitle in roleGroup.FirstGroup)
                            {
                                DockitControls.Model.SourcePermission soureceItem = new DockitControls.Model.SourcePermission();
                                soureceItem.Source = sTitle.ToString();
                                soureceItem.SourceGroup = "SharePoint Group";
                                if (viewModel.SourceChildren.Where(i => string.Equals(i.Source, soureceItem.Source, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                                {
                                    viewModel.SourceChildren.Add(soureceItem);
                                }
                            }
                        }
                        catch (Exception eX)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.MappingCollection_LoadTargetPermissions_FirstGroup, eX.Message);
                        }
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.UniqueColumnValuesView_SourceLoad_Click, eX.Message);
            }
        }

        /// <summary>
        /// Sets the flag before opening the dialog, so the template counts as updated even if the
        /// user cancels.
        /// </summary>
        private void TargetLoad_Click(object sender, RoutedEventArgs e)
        {
            _isTemplateUpdated = true;
            LoadTargetUsersFromSiteCollection();
        }

        /// <summary>
        /// Fills TargetChildren from LoadFromSPDialog and then refreshes every permission item's
        /// target list; nothing happens unless the dialog returns OK.
        /// </summary>
        private void LoadTargetUsersFromSiteCollection()
        {
            try
            {
                LoadFromSPDialog frm = new LoadFromSPDialog(true, false);
                if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    var sourceValues = (System.Net.NetworkCredential)frm.Credentials;
                    PermissionMappingViewModel viewModel = this.DataContext as PermissionMappingViewModel;

                    RoleGroup roleGroup = new RoleGroup();
                    try
                    {
                        MappingCollection mapCollection = new MappingCollection();
                        mapCollection.LoadTargetPermissions(frm, ref roleGroup);

                        // Same case-insensitive duplicate test as the source load, applied to
                        // Target, so repeated loads only add new names.
                        foreach (var sTitle in roleGroup.FirstGroup)
                        {
                            DockitControls.Model.TargetPermission soureceItem = new DockitControls.Model.TargetPermission();
                            soureceItem.Target = sTitle.ToString();
                            if (viewModel.TargetChildren.Where(i => string.Equals(i.Target, soureceItem.Target, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                            {
                                viewModel.TargetChildren.Add(soureceItem);
                            }
                        }
                        // Each item gets a new ObservableCollection copied from TargetChildren, so
                        // items do not share the collection instance but do share the
                        // TargetPermission objects. Later changes to TargetChildren reach the
                        // items only after the next load.
                        foreach (var item in viewModel.PermissionItems)
                        {
                            item.TargetItems = new System.Collections.ObjectModel.ObservableCollection<DockitControls.Model.TargetPermission>(viewModel.TargetChildren);
                        }
                    }
                    catch (Exception eX)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.MappingCollection_LoadTargetPermissions_FirstGroup, eX.Message);
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.UniqueColumnValuesView_TargetLoad_Click, eX.Message);
            }
        }

        private void ResetButton_Click(object sender, RoutedEventArgs e)
        {

        }

    }
}
