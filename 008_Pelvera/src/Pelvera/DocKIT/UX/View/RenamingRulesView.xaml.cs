/*
 * Code-behind for a renaming-rules panel that filters what can be typed into its text boxes, shows
 * inline error text when a file or folder name length limit is out of range, and raises the static
 * SharePointOnlineItemsViewModel._isDirty flag when options change or keys are pressed. When the
 * rename button is clicked, empty limit boxes are replaced on the RenamingRulesViewModel found in
 * DataContext by the SPItemNameValidator maximums.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DockitMigrator;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    public partial class RenamingRulesView : UserControl
    {
        public RenamingRulesView()
        {
            InitializeComponent();
        }
        /// <summary>
        /// PreviewTextInput runs before the typed text is inserted, so setting Handled drops any
        /// keystroke that FileProperties.IsTextInteger rejects.
        /// </summary>
        private void txtFileNameLimit_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            if (!FileProperties.IsTextInteger(e.Text))
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Each typed chunk is checked by itself with SPItemNameValidator.IsValidName and discarded
        /// if it fails.
        /// </summary>
        private void txtReplaceWith_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            if (!SPItemNameValidator.IsValidName(e.Text))
            {
                e.Handled = true;
            }
        }

        private void txtFolderNameLimit_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            if (!FileProperties.IsTextInteger(e.Text))
            {
                e.Handled = true;
            }
        }

        private void txtFileNameLimit_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                // Convert.ToInt16 throws on empty or non-numeric text, or on values outside
                // -32768..32767 such as "40000"; the empty catch then leaves the previous error
                // text unchanged.
                int length = Convert.ToInt16(txtFileNameLimit.Text.Trim());
                // Typing "0" shows the non-zero message, a value above MaxFileNameLength shows the
                // exceed message with that maximum filled in, and anything between 1 and the
                // maximum clears the message.
                if (length <= 0)
                {
                    tbFileNameLimitError.Text = DockitMigrator.Resources.TaskSchedulerResources.FileLengthNonZeroError;
                }
                else if (length > SPItemNameValidator.MaxFileNameLength)
                {
                    tbFileNameLimitError.Text = string.Format(DockitMigrator.Resources.TaskSchedulerResources.FileLengthExceedError, SPItemNameValidator.MaxFileNameLength);
                }
                else
                {
                    tbFileNameLimitError.Text = string.Empty;

                }
            }
            catch { }
        }

        private void txtFolderNameLimit_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                // Same parsing and range checks as the file limit, but compared against
                // MaxFolderNameLength.
                int length = Convert.ToInt16(txtFolderNameLimit.Text.Trim());
                if (length <= 0)
                {
                    tbFolderNameLimitError.Text = DockitMigrator.Resources.TaskSchedulerResources.FolderLengthNonZeroError;
                }
                else if (length > SPItemNameValidator.MaxFolderNameLength)
                {
                    tbFolderNameLimitError.Text = string.Format(DockitMigrator.Resources.TaskSchedulerResources.FileLengthExceedError, SPItemNameValidator.MaxFolderNameLength);
                }
                else
                {
                    tbFolderNameLimitError.Text = string.Empty;

                }
            }
            catch { }
        }

        private void cbRenameFolders_Checked(object sender, RoutedEventArgs e)
        {
            tbFileNameLimitError.Text = string.Empty;
            var migrationTab = ((MainWindow)Application.Current.MainWindow).MigrationTabControl.Content;
            // _isDirty is static, so setting it here marks the shared
            // SharePointOnlineItemsViewModel state as changed for every instance.
            SharePointOnlineItemsViewModel._isDirty = true;
        }

        private void cbReplaceInvalidChars_Checked(object sender, RoutedEventArgs e)
        {
            tbFolderNameLimitError.Text = string.Empty;
            var st = ((MainWindow)Application.Current.MainWindow).MigrationTabControl.Content;
            SharePointOnlineItemsViewModel._isDirty = true;
        }

        private void ListBoxView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        private void btnRenameFolder_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Does nothing unless DataContext is a RenamingRulesViewModel.
                RenamingRulesViewModel rdlViewModel = this.DataContext as RenamingRulesViewModel;
                if (rdlViewModel != null)
                {
                    // A blank box means no limit was entered, so the view model gets the
                    // validator's maximum instead of having no value.
                    if (txtFolderNameLimit.Text.Trim().Equals(string.Empty))
                    {
                        rdlViewModel.MaxAllowedFolderNameLength = SPItemNameValidator.MaxFolderNameLength;
                    }
                    if (txtFileNameLimit.Text.Trim().Equals(string.Empty))
                    {
                        rdlViewModel.MaxAllowedFileNameLength = SPItemNameValidator.MaxFileNameLength;
                    }
                }
            }
            catch { }
        }

        private void txtFolderNameLimit_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Escape and Return leave the dirty flag alone; every other key marks the settings
                // as changed.
                if ((e.Key != Key.Escape) && (e.Key != Key.Return))
                {
                    if (SharePointOnlineItemsViewModel._isDirty == false)
                    {
                        SharePointOnlineItemsViewModel._isDirty = true;
                    }
                }
            }
            catch { }
        }

        private void txt_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {

        }
    }
}
