/*
 * Binds two combo boxes on a wizard page to a TaskSettings object. One combo picks how an existing
 * file is handled and the other how an existing folder is handled; an append-text box appears when
 * index 2 is picked. On Loaded the page records itself as the current settings page, and Load
 * copies the stored options into the controls. The selection and text handlers then write each
 * change back into the settings at once. Validate checks that append text was typed where it is
 * needed, and Save or SaveSettings copies the final control state into the settings.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Windows.Application.UI;
using Pelvera.DMS;
using Pelvera.DMS.AllList;
using System.Windows.Interop;
using Pelvera.Dockit.Importing;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for FileOptionsPage.xaml
    /// </summary>
    public partial class FileOptionsPage : Page
    {
        private INavigator Navigator;
        private IntPtr Handle;
        /// <summary>
        /// Only the constructor that takes NavigationPages sets this. The parameterless constructor
        /// leaves it null, yet Load, Save and the event handlers all read through it.
        /// </summary>
        private TaskSettings _taskSettings;

        /// <summary>
        /// The second constructor replaces this instance with its argument. On Loaded the page
        /// records itself in it as the current settings page.
        /// </summary>
        FSUIManagement.NavigatePage.NavigationPages _navigationPage = new FSUIManagement.NavigatePage.NavigationPages();

        public FileOptionsPage()
        {
            InitializeComponent();
        }

        public FileOptionsPage(NavigatePage.NavigationPages navigationPage)
        {
            _taskSettings = navigationPage.TaskSettings;
            this._navigationPage = navigationPage;
            InitializeComponent();
        }

        #region Public Methods
        public void Load()
        {
            // File combo indexes 0 to 3 map to AddNewVersion, DeleteAndAddNew, AppendText and
            // IgnoreAdd. An Option matching none of them leaves SelectedIndex as the XAML set it.
            // Setting SelectedIndex raises the combo's SelectionChanged event whenever the index
            // actually changes.
            if (_taskSettings.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.AddNewVersion)
                CboFileOptions.SelectedIndex = 0;
            else if (_taskSettings.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.DeleteAndAddNew)
                CboFileOptions.SelectedIndex = 1;
            else if (_taskSettings.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.AppendText)
            {
                CboFileOptions.SelectedIndex = 2;
                // The saved text is restored only for AppendText; for any other option the box
                // keeps whatever it already held.
                FileAppendTextBox.Text = _taskSettings.FileOptions.AppendText;
            }
            else if( _taskSettings.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.IgnoreAdd)
            {
                CboFileOptions.SelectedIndex = 3;
            }

            // The folder combo maps only three options, indexes 0 to 2.
            if (_taskSettings.FolderOptions.Option == FolderOptions.ExistingFolderSettingsOption.AddNewVersion)
                CboFolderOptions.SelectedIndex = 0;
            else if (_taskSettings.FolderOptions.Option == FolderOptions.ExistingFolderSettingsOption.DeleteAndAddNew)
                CboFolderOptions.SelectedIndex = 1;
            else if (_taskSettings.FolderOptions.Option == FolderOptions.ExistingFolderSettingsOption.AppendText)
            {
                CboFolderOptions.SelectedIndex = 2;
                FolderAppendTextBox.Text = _taskSettings.FolderOptions.AppendText;
            }

            // This runs after the combo was set. For a TaskType equal to the value from v.cc(), a
            // stored AddNewVersion leaves index 0 on screen but IgnoreAdd in the settings.
            if (_taskSettings.TaskType == XamlGeneratedNamespace.v.cc())
            {
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.IgnoreAdd;
            }
        }

        public bool Validate()
        {
            try
            {
                // The case where both fields are blank is tested first, because the folder-only
                // branch would otherwise return after showing just the folder error. Trim makes
                // text of only spaces count as blank, so "   " fails.
                if (CboFolderOptions.SelectedIndex == 2 && string.IsNullOrEmpty(FolderAppendTextBox.Text.Trim()) &&
                    CboFileOptions.SelectedIndex == 2 && string.IsNullOrEmpty(FileAppendTextBox.Text.Trim()))
                {
                    ErrorFolderTxtBlk.Visibility = Visibility.Visible;
                    ErrorFolderTxtBlk.Text = XamlGeneratedNamespace.v.kv();
                    ErrorFileTxtBlk.Visibility = Visibility.Visible;
                    ErrorFileTxtBlk.Text = XamlGeneratedNamespace.v.kw();
                    return false;
                }
                else if (CboFolderOptions.SelectedIndex == 2 && string.IsNullOrEmpty(FolderAppendTextBox.Text.Trim()))
                {
                    ErrorFolderTxtBlk.Visibility = Visibility.Visible;
                    ErrorFolderTxtBlk.Text = XamlGeneratedNamespace.v.kv();
                    return false;
                }
                else if (CboFileOptions.SelectedIndex == 2 && string.IsNullOrEmpty(FileAppendTextBox.Text.Trim()))
                {
                    ErrorFileTxtBlk.Visibility = Visibility.Visible;
                    ErrorFileTxtBlk.Text = XamlGeneratedNamespace.v.kw();
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch (Exception ex)
            {
                // Any exception during the checks counts as a failed validation instead of
                // reaching the wizard.
                return false;
            }

        }

        public void Save()
        {
            // Index -1, which means nothing is picked, matches no branch and leaves the stored
            // option unchanged. AppendText is written only for index 2, so text saved earlier
            // stays in the settings when another option is chosen.
            if (CboFolderOptions.SelectedIndex == 0)
            {
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.AddNewVersion;
            }
            else if (CboFolderOptions.SelectedIndex == 1)
            {
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.DeleteAndAddNew;
            }
            else if (CboFolderOptions.SelectedIndex == 2)
            {
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.AppendText;
                _taskSettings.FolderOptions.AppendText = FolderAppendTextBox.Text.Trim();
            }

            if (CboFileOptions.SelectedIndex == 0)
            {
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.AddNewVersion;
            }
            else if (CboFileOptions.SelectedIndex == 1)
            {
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.DeleteAndAddNew;
            }
            else if (CboFileOptions.SelectedIndex == 2)
            {
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.AppendText;
                _taskSettings.FileOptions.AppendText = FileAppendTextBox.Text.Trim();
            }
            else if (CboFileOptions.SelectedIndex == 3)
            {
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.IgnoreAdd;
            }
        }

        /// <summary>
        /// The file and folder options are saved as picked. The remaining options are assigned
        /// repeatedly, so only the last assignment of each property takes effect.
        /// </summary>
        public void SaveSettings()
        {
            // The empty catch swallows exceptions from Save or from the assignments below, so
            // callers get no sign that saving stopped partway.
            try
            {
                // The file and folder options are saved as picked on this page.
                Save();

                _taskSettings.FileOptions.DoNotImportWithErrors = false;
                _taskSettings.FileOptions.DoNotImportWithErrors = true;

                if (_taskSettings.TaskType == XamlGeneratedNamespace.v.cc())
                {
                    _taskSettings.FileOptions.VersionSuppressRequired = true;
                    _taskSettings.FileOptions.VersionSuppressRequired = false;
                }
            }
            catch (Exception ex)
            {
            }
        }

        #endregion
        #region Private Methods

        private char[] InvalidCharacters()
        {
            return "~#%&*:<>?/{|}".ToCharArray();
        }

        protected void SetError(System.Windows.Forms.Control control, string Message)
        {
            // The caption is the Text of the form holding control, so control must sit on a
            // Windows Forms form.
            System.Windows.Forms.MessageBox.Show(Message, control.FindForm().Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
        }

        protected void ClearError(System.Windows.Forms.Control control)
        {
        }

        protected void ClearAllErrors()
        {
        }
        #endregion
        #region Events

        private void CboFolderOptions_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Hidden, unlike Collapsed, keeps the panel's layout space, so the page does not shift
            // when the append box toggles. Leaving index 2 also hides any folder error that
            // Validate showed.
            if (CboFolderOptions.SelectedIndex == 2)
            {
                FolderAppendPanel.Visibility = Visibility.Visible;
            }
            else
            {
                ErrorFolderTxtBlk.Visibility = Visibility.Hidden;
                FolderAppendPanel.Visibility = Visibility.Hidden;
            }

            // The option is written as soon as the selection changes, so the settings follow the
            // combo before Save runs. The append text itself is stored by
            // FolderAppendTextBox_TextChanged.
            if (CboFolderOptions.SelectedIndex == 0)
            {
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.AddNewVersion;
            }
            else if (CboFolderOptions.SelectedIndex == 1)
            {
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.DeleteAndAddNew;
            }
            else if (CboFolderOptions.SelectedIndex == 2)
            {
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.AppendText;
            }
        }

        private void CboFileOptions_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (CboFileOptions.SelectedIndex == 2)
            {
                FileAppendPanel.Visibility = Visibility.Visible;
            }
            else
            {
                ErrorFileTxtBlk.Visibility = Visibility.Hidden;
                FileAppendPanel.Visibility = Visibility.Hidden;
            }

            // Index 3 (IgnoreAdd) exists only on the file combo; the show/hide rule above matches
            // the folder combo's.
            if (CboFileOptions.SelectedIndex == 0)
            {

                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.AddNewVersion;
            }
            else if (CboFileOptions.SelectedIndex == 1)
            {

                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.DeleteAndAddNew;
            }
            else if (CboFileOptions.SelectedIndex == 2)
            {

                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.AppendText;
            }
            else if (CboFileOptions.SelectedIndex == 3)
            {
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.IgnoreAdd;
            }
        }

        private void FolderPrependTextBox_TextChanged(object sender, EventArgs e)
        {
        }

        private void FolderAppendTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Typing hides the error Validate showed and stores the trimmed text at once, so " abc
            // " is saved as "abc".
            ErrorFolderTxtBlk.Visibility = Visibility.Hidden;
            _taskSettings.FolderOptions.AppendText = FolderAppendTextBox.Text.Trim();
        }

        private void FilePrependTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
        }

        private void FileAppendTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // This mirrors the folder box: it hides the file error and stores the trimmed text.
            ErrorFileTxtBlk.Visibility = Visibility.Hidden;
            _taskSettings.FileOptions.AppendText = FileAppendTextBox.Text.Trim();
        }

        #endregion

        private void FileOptionsPage_Loaded(object sender, RoutedEventArgs e)
        {
            // The page registers itself before Load runs. WPF can raise Loaded again when the page
            // re-enters the visual tree, and each time Load rereads the stored settings into the
            // controls.
            this._navigationPage.CurrentSettingsPage = FSUIManagement.NavigatePage.SavePage.FileOptionsPage;
            ErrorFolderTxtBlk.Visibility = Visibility.Hidden;
            ErrorFileTxtBlk.Visibility = Visibility.Hidden;
            Load();
        }
    }
}
