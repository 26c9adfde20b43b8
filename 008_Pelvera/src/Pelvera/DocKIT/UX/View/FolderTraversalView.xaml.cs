/*
 * Code-behind for the folder-traversal options of one import item. Clicks on the traversal radios
 * and the top-level folder box set the static SharePointOnlineItemsViewModel._isDirty flag or
 * update the FolderTraversalViewModel. They then call SaveFolderTraversalOption, which copies the
 * view model's choices into its CurrentItemToImportItem, rebuilds that item's FolderOptions and
 * recomputes its IsDirty. The same choices are then mirrored onto the matching entry in the main
 * view model's ImportItems list.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using DockitMigrator;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    public partial class FolderTraversalView
    {
        #region Static Variables
        /// <summary>
        /// This is a public static field, so one value is shared by every instance and any code can
        /// reassign it.
        /// </summary>
        public static string DefaultOptions = "ALL FILES AND FOLDERS";
        #endregion Static Variables

        /// <summary>The top-level folder box under the name the items-to-import view sets it by.</summary>
        public CheckBox NonTopLevelFolder => CreateTopLevelFolderYesRButton;

        public FolderTraversalView()
        {
            InitializeComponent();
        }

        #region Events
        private void AllFilesAndFoldersTraversal_Click(object sender, RoutedEventArgs e)
        {
            RadioButton travesalRadioButton = sender as RadioButton;
            if (travesalRadioButton != null && this.DataContext is FolderTraversalViewModel)
            {
                // The dirty flag is static, so it marks shared state rather than this view alone.
                SharePointOnlineItemsViewModel._isDirty = true;
                FolderTraversalViewModel ftViewModel = this.DataContext as FolderTraversalViewModel;
                // The radio's tooltip text becomes the stored traversal option string. A radio
                // without a ToolTip throws here, and this handler has no catch.
                string traversalOption = travesalRadioButton.ToolTip.ToString();
                ftViewModel.TravesalOption = traversalOption;
                SaveFolderTraversalOption();
            }
        }

        /// <summary>
        /// Unlike the click handler above, this one leaves TravesalOption unchanged and saves
        /// whatever the view model's flags already hold.
        /// </summary>
        private void TopLevelFilesTraversal_Click(object sender, RoutedEventArgs e)
        {
            SharePointOnlineItemsViewModel._isDirty = true;
            SaveFolderTraversalOption();
        }

        /// <summary>
        /// To save the folder traversal option to import item
        /// </summary>
        private void SaveFolderTraversalOption()
        {
            try
            {
                if (this.DataContext is FolderTraversalViewModel)
                {
                    FolderTraversalViewModel ftViewModel = this.DataContext as FolderTraversalViewModel;
                    // The enum comes from the view model's boolean flags, while
                    // FolderTraversalOption further down stores the TravesalOption string; the two
                    // are saved side by side.
                    FolderTraversalOption traverslOption = GetTraversalOption(ftViewModel);

                    if (ftViewModel.CreateTopLevelFolderYes)
                    {
                        ftViewModel.CurrentItemToImportItem.CreateTopLevelFolder = true;
                    }
                    else
                    {
                        ftViewModel.CurrentItemToImportItem.CreateTopLevelFolder = false;
                    }
                    ftViewModel.CurrentItemToImportItem.FolderTraversalOption = ftViewModel.TravesalOption;

                    // A new FolderOptions object replaces any previous one on every save, so only
                    // CreateTopLevelFolder and TraversalOption are carried over.
                    ftViewModel.CurrentItemToImportItem.FolderOption = new FolderOptions();
                    ftViewModel.CurrentItemToImportItem.FolderOption.CreateTopLevelFolder = ftViewModel.CurrentItemToImportItem.CreateTopLevelFolder;
                    ftViewModel.CurrentItemToImportItem.FolderOption.TraversalOption = traverslOption;
                    // IsDirty is recomputed by the item's own IsDirtyProperty after all the fields
                    // above are set, so it reflects this save.
                    ftViewModel.CurrentItemToImportItem.IsDirty = ftViewModel.CurrentItemToImportItem.IsDirtyProperty(ftViewModel.CurrentItemToImportItem);

                    MainPage mainPage = (((MainWindow)Application.Current.MainWindow).MainFrame.Content) as MainPage;
                    if (mainPage._mainViewModel != null)
                    {
                        // An entry matches when both FilePath and TargetPath are equal without
                        // regard to case. For example, C:\Docs matches c:\docs. Only the first
                        // match is updated.
                        var item = mainPage._mainViewModel.ImportItems.FirstOrDefault(importItem => string.Equals(importItem.FilePath, ftViewModel.CurrentItemToImportItem.FilePath, StringComparison.InvariantCultureIgnoreCase) && string.Equals(importItem.TargetPath, ftViewModel.CurrentItemToImportItem.TargetPath, StringComparison.InvariantCultureIgnoreCase));
                        if (item != null)
                        {
                            // Only these two values are mirrored to the main list entry; the
                            // rebuilt FolderOption and IsDirty stay on CurrentItemToImportItem.
                            item.CreateTopLevelFolder = ftViewModel.CurrentItemToImportItem.CreateTopLevelFolder;
                            item.FolderTraversalOption = ftViewModel.CurrentItemToImportItem.FolderTraversalOption;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.UX.View.FolderTraversalView",
              "SaveFolderTraversalOption", ex.Message);
            }
        }

        /// <summary>
        /// To get traversal value from the view model selection 
        /// </summary>
        /// <param name="viewModelObj"></param>
        /// <returns></returns>
        private FolderTraversalOption GetTraversalOption(FolderTraversalViewModel viewModelObj)
        {
            // The flags are tested in a fixed order and the first true one wins; if none are set,
            // the default is AllFilesAndFolders. For example, if FilesOnly and FoldersOnly are
            // both true, the result is FilesOnly.
            FolderTraversalOption traverslOption = FolderTraversalOption.AllFilesAndFolders;
            if (viewModelObj.AllFilesAndFolders)
            {
                traverslOption = FolderTraversalOption.AllFilesAndFolders;
            }
            else if (viewModelObj.FilesOnly)
            {
                traverslOption = FolderTraversalOption.FilesOnly;
            }
            else if (viewModelObj.TopLevelFilesOnly)
            {
                traverslOption = FolderTraversalOption.TopLevelFilesOnly;
            }
            else if (viewModelObj.FoldersOnly)
            {
                traverslOption = FolderTraversalOption.FoldersOnly;
            }
            else if (viewModelObj.None)
            {
                traverslOption = FolderTraversalOption.None;
            }
            return traverslOption;
        }

        private void FoldersOnlyTraversal_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// To clear the message amd DestinationContainer
        /// </summary>
        private void ClearControlMessages()
        {
            // This assumes the frame holds a MainPage. The message text block is hidden, and any
            // controls in DestinationContainer are removed.
            MainPage mainPage = (((MainWindow)Application.Current.MainWindow).MainFrame.Content) as MainPage;
            mainPage.InfoMessageTextBlock.Visibility = Visibility.Collapsed;
            if (mainPage.DestinationContainer.Children.Count > 0)
            {
                mainPage.DestinationContainer.Children.Clear();
            }
        }

        private void DocumentDestinationAction_Click(object sender, RoutedEventArgs e)
        {
            ClearControlMessages();
        }

        private void CreateTopLevelFolderOption_Click(object sender, RoutedEventArgs e)
        {
            FolderTraversalViewModel ftViewModel = this.DataContext as FolderTraversalViewModel;
            if (ftViewModel != null)
            {
                // IsChecked.Value throws if the box is in the indeterminate (null) state.
                // Otherwise the two view-model flags are set as opposites, so exactly one of them
                // is true before the save.
                if (CreateTopLevelFolderYesRButton.IsChecked.Value == true)
                {
                    ftViewModel.CreateTopLevelFolderYes = true;
                    ftViewModel.CreateTopLevelFolderNo = false;
                }
                else
                {
                    ftViewModel.CreateTopLevelFolderNo = true;
                    ftViewModel.CreateTopLevelFolderYes = false;
                }

                // The save runs after both flags are set, because SaveFolderTraversalOption reads
                // CreateTopLevelFolderYes to decide what to store.
                SaveFolderTraversalOption();
            }
        }

        #endregion Events
    }
}
