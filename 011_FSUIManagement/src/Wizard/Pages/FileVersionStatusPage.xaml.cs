/*
 * A wizard page that shows and records how files are matched to existing list items: create as new
 * item, update with version, overwrite, or update without version. The constructor takes the
 * shared navigation object and keeps its list task settings. When the page is loaded, the Loaded
 * handler marks this page as current and calls Load, which turns the reference column and
 * ItemAction into enabled and checked radio buttons. Validate checks the selection, and Save
 * writes the checked option back into the same settings object that Load read.
 */
using Dockit365.Split.DataFile;
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Dockit.AllList;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Windows.Application.Logging;
using TaskSettings = Pelvera.Dockit.Importing.Model.TaskSettings;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for FileVersionStatusPage.xaml
    /// </summary>
    public partial class FileVersionStatusPage : Page
    {
        /// <summary>
        /// Shared wizard state; its ListTaskSettings is the object that Load reads and Save
        /// changes.
        /// </summary>
        private NavigatePage.NavigationPages _navigationPages;
        /// <summary>
        /// Written with its full name because the TaskSettings alias above points at the
        /// Importing.Model type.
        /// </summary>
        private Pelvera.Dockit.AllList.Updating.Model.TaskSettings _taskSettings;
        /// <summary>
        /// Assigned in Load from the list task settings.
        /// </summary>
        private LookupDataFile _lookup;
        private TaskSettings _fsTaskSettings;

        #region Constructor
        /// <summary>
        /// Fields are set before InitializeComponent, so they already hold values when the Loaded
        /// handler calls Load.
        /// </summary>
        public FileVersionStatusPage(NavigatePage.NavigationPages navigationPages)
        {
            this._navigationPages = navigationPages; //set pages
            this._taskSettings = _navigationPages.ListTaskSettings; //set list task settings
            this._fsTaskSettings = _navigationPages.TaskSettings; //set task settings
            InitializeComponent(); //initialize component
        }
        //Set page variable default to design mode
        public FileVersionStatusPage()
        {
            InitializeComponent();
        }

        #endregion

        #region Load
        public void Load()
        {
            try
            {
                _lookup = _taskSettings.Lookup;
                DataFileInformation contentfileInfo = _lookup.ContentTable;
                // The import options grid is usable only when the action type is Import.
                ImportActionGrid.IsEnabled = _taskSettings.ActionType == BaseActionType.Import;

                if (string.IsNullOrEmpty(_taskSettings.Metadata.ReferenceColumn))//check weather reference column is present
                {
                    ReferenceColumnTxtBlk.Text = "No timestamp reference is selected";
                    TimestampFolderBox.Visibility = Visibility.Visible; //show the indicator when there is no reference
                }
                else
                {
                    ReferenceColumnTxtBlk.Text = _taskSettings.Metadata.ReferenceColumn;
                    TimestampFolderBox.Visibility = Visibility.Collapsed; //hide the indicator when a reference is selected
                }
                // When an import has no reference column, only "Create as new item" stays enabled.
                // A null column counts as missing here, the same as an empty one.
                EnableVersioningOptions(_taskSettings.ActionType != BaseActionType.Import || !string.IsNullOrEmpty(_taskSettings.Metadata.ReferenceColumn)); //if the reference column is empty then disable the versioning option
            }
            catch (Exception ex)
            {
                // The error is logged and swallowed, and the radio button setup below still runs.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Load", "FileVersionStatusPage", ex.Message);
            }

            // The suppress flag is applied before the ItemAction switch, which sets IsChecked
            // again, so the switch runs last.
            if (_taskSettings.FileOptions.VersionSuppressRequired) //if the version option is true
            {
                UpdateWithoutVersionOption.IsChecked = true;
                // Turns the hyperlink back on even if EnableVersioningOptions turned it off above.
                UpdateWithoutVersionOptionHyperLink.IsEnabled = true;
            }
            else
                UpdateWithVersionOption.IsChecked = true;

            WarningPanel.Visibility = Visibility.Collapsed;
            //set versioning option update, overwrite, new version item
            switch (_taskSettings.Metadata.ItemAction)
            {
                // AddVersion and CreateAsNewListItem map to each other here and in Save, so this
                // choice is kept after a save.
                case ItemActionOptions.AddVersion:
                    {
                        CreateAsNewListItem.IsChecked = true;
                        break;
                    }
                // NewUniqueItem is shown as update with version, and Save then writes
                // UpdateDocumentMetadata, so NewUniqueItem is not kept after a save.
                case ItemActionOptions.NewUniqueItem:
                case ItemActionOptions.UpdateDocumentMetadata:
                    {
                        UpdateWithVersionOption.IsChecked = true;
                        break;
                    }
                case ItemActionOptions.Overwrite:
                    {
                        OverwriteExistingItemOption.IsChecked = true;
                        break;
                    }
                case ItemActionOptions.UpdateDocumentMetadata_NoVer:
                    {
                        UpdateWithoutVersionOption.IsChecked = true;
                        UpdateWithoutVersionOptionHyperLink.IsEnabled = true;
                        break;
                    }
                // Any other value, including the default that Save writes when nothing is checked,
                // falls back to creating a new item.
                default:
                    {
                        CreateAsNewListItem.IsChecked = true;
                        break;
                    }
            }

            InvalidateWarningPanel();
        }

        #endregion

        #region Validate
        /// <summary>
        /// Fails only when the versioning options are disabled and create as new item is not
        /// checked. Any exception is logged and also returns false.
        /// </summary>
        public bool Validate()
        {
            try
            {
                if (UpdateWithVersionOption.IsEnabled == false)
                {
                    if (CreateAsNewListItem.IsChecked == false)
                    {
                        MessageBox.Show(CreateAsNewListItem.ToString(), "Dockit");
                        return false;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Validate", "FileVersionStatusPage", ex.Message);
                return false;
            }
        }

        #endregion

        #region Save
        public void Save()
        {
            // The options are tested in this order and the first checked one wins. The else branch
            // changes only ItemAction, so ActionColumn and VersionSuppressRequired keep their old
            // values. The AddVersion branch also leaves VersionSuppressRequired as it was.
            if (CreateAsNewListItem.IsChecked == true)
            {
                _taskSettings.Metadata.ItemAction = ItemActionOptions.AddVersion;
                _taskSettings.Metadata.ActionColumn = "";
            }
            else if (UpdateWithVersionOption.IsChecked == true)
            {
                _taskSettings.Metadata.ItemAction = ItemActionOptions.UpdateDocumentMetadata;
                _taskSettings.Metadata.ActionColumn = "";
                _taskSettings.FileOptions.VersionSuppressRequired = false;
            }
            else if (OverwriteExistingItemOption.IsChecked == true)
            {
                _taskSettings.Metadata.ItemAction = ItemActionOptions.Overwrite;
                _taskSettings.Metadata.ActionColumn = "";
                _taskSettings.FileOptions.VersionSuppressRequired = false;
            }
            else if (UpdateWithoutVersionOption.IsChecked == true)
            {
                _taskSettings.Metadata.ItemAction = ItemActionOptions.UpdateDocumentMetadata_NoVer;
                _taskSettings.Metadata.ActionColumn = "";
                _taskSettings.FileOptions.VersionSuppressRequired = true;
            }
            else
            {
                _taskSettings.Metadata.ItemAction = default(ItemActionOptions); //initializing default conditions
            }

            // These three settings are set the same way whatever option was chosen.
            _taskSettings.Metadata.CountAsError = false;
            _taskSettings.Metadata.DoesContinueWithWarnings = false;
            _taskSettings.FolderOptions.CreateUnavailableFolders = true;
        }

        #endregion

        #region UserDefinedMethods
        private void InvalidateWarningPanel()
        {
        }

        /// <summary>
        /// CreateAsNewListItem is always enabled, so at least one option can always be selected.
        /// </summary>
        private void EnableVersioningOptions(bool bEnabled)
        {
            CreateAsNewListItem.IsEnabled = true;
            UpdateWithVersionOption.IsEnabled = bEnabled;
            OverwriteExistingItemOption.IsEnabled = bEnabled;
            UpdateWithoutVersionOption.IsEnabled = bEnabled;
            UpdateWithoutVersionOptionHyperLink.IsEnabled = bEnabled;
        }

        /// <summary>
        /// Selects the item equal to find and falls back to the first item when there is no match.
        /// For example, items "A","B" with find "C" gives IndexOf -1, so the index becomes 0 and
        /// "A" is selected. An empty list leaves the selection unchanged.
        /// </summary>
        private void FindAndSelectMetadataField(ComboBox sender, string find)
        {
            try
            {
                var i = sender.Items.IndexOf(find);
                if (i < 0)
                    i = 0;
                if (sender.Items.Count > 0)
                    sender.SelectedIndex = i;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Validate", "FileVersionStatusPage", ex.Message);
            }
        }
        #endregion

        #region EventRegion
        /// <summary>
        /// Records this page as the current settings page before filling the controls.
        /// </summary>
        private void FileVersionStatusPage_Loaded(object sender, RoutedEventArgs e)
        {
            this._navigationPages.CurrentSettingsPage = NavigatePage.SavePage.FileVersionStatusPage;
            Load();
        }
        #endregion
    }
}
