/*
 * Lets the user choose what happens to source files after migration (a Move, Backup or Delete
 * option, or Disabled) and where they go, storing the choice in the task's SourceMoveItem
 * settings. Load copies those settings into private fields and then into the controls each time
 * the page loads. Save reads the controls back and writes all four SourceMoveItem values. The Yes
 * button's Click handler and the combo box's selection handler also write MoveOption into the task
 * settings as the user changes them, before Save runs.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for PostMigrationSettingsPage.xaml
    /// </summary>
    public partial class PostMigrationSettingsPage : Page
    {
        /// <summary>
        /// The constructor argument replaces this instance; the default instance is used only when
        /// the page is built without one.
        /// </summary>
        private FSUIManagement.NavigatePage.NavigationPages _navigationPage = new FSUIManagement.NavigatePage.NavigationPages();
        /// <summary>
        /// Set only by the constructor that takes NavigationPages; Load, Save and the click and
        /// selection handlers all dereference it.
        /// </summary>
        Pelvera.Dockit.Importing.Model.TaskSettings m_TaskSettings;
        private string _targetLocation = string.Empty;
        private Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions _moveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Move;
        /// <summary>
        /// Read from CreateUnavailableFolders by Load and written back unchanged by Save; no
        /// control on this page edits it.
        /// </summary>
        private bool _isCreateTargerDoesNotExist = false;
        private bool _isTimeStampFolderCreation = false;
        private bool _isEnabled = false;
        public PostMigrationSettingsPage()
        {
            InitializeComponent();
        }
        public PostMigrationSettingsPage(FSUIManagement.NavigatePage.NavigationPages navigationPage)
        {
            m_TaskSettings = navigationPage.TaskSettings;
            _navigationPage = navigationPage;
            InitializeComponent();
        }

        public void Load()
        {
            // Any option other than Disabled counts as moving being enabled.
            if (m_TaskSettings.SourceMoveItem.MoveOption == Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Disabled)
            {
                _isEnabled = false;
            }
            else
            {
                _isEnabled = true;
            }
            _isTimeStampFolderCreation = m_TaskSettings.SourceMoveItem.CreateTimeStampFolder;
            _isCreateTargerDoesNotExist = m_TaskSettings.SourceMoveItem.CreateUnavailableFolders;
            _targetLocation = m_TaskSettings.SourceMoveItem.TargetLocation;
            _moveOption = m_TaskSettings.SourceMoveItem.MoveOption;
            // MoveYes is set before SelectedIndex because changing SelectedIndex raises
            // CboFileOption_SelectionChanged, which rewrites MoveOption only while MoveYes is
            // checked. In the disabled branch, this order keeps Disabled from being overwritten.
            if (_isEnabled)
            {
                MoveYes.IsChecked = true;
                MovePanel.IsEnabled = true;
                // The index is the option's numeric value minus one, the reverse of Save's mapping
                // of index 0, 1 and others to Move, Backup and Delete. For example, a value of 2
                // selects index 1. The two agree only while those options are numbered one above
                // their indexes.
                CboFileOption.SelectedIndex = (((int)_moveOption) - 1);
            }
            else
            {
                MoveYes.IsChecked = false;
                MovePanel.IsEnabled = false;
                CboFileOption.SelectedIndex = 0;
            }
            txtTargetLocation.Text = _targetLocation;
            TimeStampFolderCheckbox.IsChecked = _isTimeStampFolderCreation;
        }

        /// <summary>
        /// The page has no conditions that block moving on, so it always validates.
        /// </summary>
        public bool validate()
        {
            return true;
        }

        public void Save()
        {
            
            _isEnabled = MoveYes.IsChecked.Value;
            if (_isEnabled)
            {
                // Index 0 maps to Move, 1 to Backup, and any other index to Delete.
                if (CboFileOption.SelectedIndex == 0)
                {
                    _moveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Move;
                }
                else if (CboFileOption.SelectedIndex == 1)
                {
                    _moveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Backup;
                }
                else
                {
                    _moveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Delete;
                }
                _targetLocation = txtTargetLocation.Text;
                _isTimeStampFolderCreation = TimeStampFolderCheckbox.IsChecked.Value;
            }
            else
            {
                // When moving is off, the typed folder and checkbox are discarded. The target
                // becomes TaskManager.BackupFolderPath and timestamp folders are switched on.
                _moveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Disabled;
                _targetLocation = Pelvera.DMS.TaskManager.BackupFolderPath;
                _isTimeStampFolderCreation = true;
            }
            // All four values are written every time, so CreateUnavailableFolders goes back with
            // the value Load read.
            m_TaskSettings.SourceMoveItem.MoveOption = _moveOption;
            m_TaskSettings.SourceMoveItem.TargetLocation = _targetLocation;
            m_TaskSettings.SourceMoveItem.CreateUnavailableFolders = _isCreateTargerDoesNotExist;
            m_TaskSettings.SourceMoveItem.CreateTimeStampFolder = _isTimeStampFolderCreation;
        }


        private void MoveYes_CheckedChanged(object sender, EventArgs e)
        {
           
            MovePanel.IsEnabled = true;
        }

        private void MoveNo_CheckedChanged(object sender, EventArgs e)
        {
            MovePanel.IsEnabled = false;
        }
        private void FolderBrowserButton_Click(object sender, System.EventArgs e)
        {
        }

        private void cboFileOption_SelectedIndexChanged(object sender, System.EventArgs e)
        {
        }

        private void txtTargetLocation_TextChanged(object sender, System.EventArgs e)
        {
        }

        private void TimeStampFolderCheckbox_CheckedChanged(object sender, System.EventArgs e)
        {
        }

        private void MoveYes_Click(object sender, RoutedEventArgs e)
        {
            // Writes the task settings immediately: checking picks Move regardless of the combo
            // box selection, and unchecking sets Disabled. Setting IsChecked from code, as Load
            // does, does not raise Click.
            if (MoveYes.IsChecked == true)
            {
                MovePanel.IsEnabled = true;
                m_TaskSettings.SourceMoveItem.MoveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Move;
            }
            else
            {
                MovePanel.IsEnabled = false;
                m_TaskSettings.SourceMoveItem.MoveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Disabled;
            }
        }

        private void BrowseBtn_Click(object sender, RoutedEventArgs e)
        {
          System.Windows.Forms.FolderBrowserDialog folderBrowser = new System.Windows.Forms.FolderBrowserDialog();
            folderBrowser.ShowDialog();
            // The dialog result is not checked. An empty selected path leaves the text box as it
            // was; otherwise the chosen folder replaces its text.
            if (folderBrowser.SelectedPath == "")
            {
              folderBrowser.SelectedPath = txtTargetLocation.Text;
            }
            else
            {
                txtTargetLocation.Text = folderBrowser.SelectedPath;
            }
        }

        /// <summary>
        /// Also fires when Load sets SelectedIndex; MoveOption is only rewritten while moving is
        /// enabled.
        /// </summary>
        private void CboFileOption_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (MoveYes.IsChecked != true)
            {
                return;
            }
            if (CboFileOption.SelectedIndex == 0)
            {
                m_TaskSettings.SourceMoveItem.MoveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Move;
            }
            else if (CboFileOption.SelectedIndex == 1)
            {
                m_TaskSettings.SourceMoveItem.MoveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Backup;
            }
            else
            {
                m_TaskSettings.SourceMoveItem.MoveOption = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.Delete;
            }
        }

        private void PostMigrationSettingsPage_Loaded(object sender, RoutedEventArgs e)
        {
            // Each time the page is shown, the controls are refilled from the task settings, so a
            // typed target location that was not saved is lost.
            _navigationPage.CurrentSettingsPage = FSUIManagement.NavigatePage.SavePage.PostMigrationValidationPage;
            Load();
        }
    }
}
