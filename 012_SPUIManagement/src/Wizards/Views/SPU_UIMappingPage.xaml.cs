/*
 * Backs a WPF wizard page where the user picks the user, domain, column, list creation and
 * permission mapping templates for a task and chooses how users are mapped. MappingPage_Loaded
 * first fills the combo boxes from the template folders under TaskManagerBase, through
 * LoadColumnMappingTemplate and then LoadTemplates, writing the default column, bookmarks and
 * permission templates when needed. Only then does it call Load, which matches the names stored in
 * _taskSettings.Lookup against those combo items by exact text. Validate checks the user mapping
 * choice, and Save writes every selection back into the same Lookup. The radio-button click
 * handlers keep each panel's IsEnabled in step with its Yes/No choice.
 */
#region "Namespace"

using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Collections.Generic;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica;
using SPUIManagement.SPUIPage;
using SPUIManagement.Local;
using Pelvera.XPlica.Exporting.Model;
using MappingSettings = Pelvera.XPlica.MappingSettings;
using MappingPermissions = Pelvera.DMS.Controls.MappingPermissions;
using SystemDateUpdateOptions = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions;
using SystemUserUpdateOptions = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions;
using ContentTypeOptions = Pelvera.DMS.Controls.MetadataContentTypeOptions;
using CheckInCommentOptions = Pelvera.DMS.Controls.MetadataCheckInCommentOptions;

#endregion

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for MappingPage.xaml
    /// </summary>
    public partial class MappingPage : Page
    {
        #region private variables

        /// <summary>
        /// Set only by the first constructor; the other two constructors leave it at its default
        /// value.
        /// </summary>
        private MovingPage _movingPage;
        /// <summary>
        /// The settings this page reads in Load and writes in Save, always through its Lookup
        /// member, apart from the IsColumnMappingYes flag read by Load and cleared by Save.
        /// </summary>
        private TaskSettings _taskSettings;
        /// <summary>
        /// Working object for the column template being built. LoadColumnMappingTemplate reuses it,
        /// first for the default template and then for the bookmarks template, so afterwards it
        /// holds the last one built.
        /// </summary>
        private MappingSettings _mappingSettings;
        /// <summary>
        /// Working object for the default permission template that LoadColumnMappingTemplate
        /// creates when the permission combo lacks it.
        /// </summary>
        private UserMappingSettings _usermappingSettings;

        /// <summary>
        /// Scratch index used by NoToDomainOption_Click when it selects the NONE entry of a combo.
        /// Load and Save each declare their own local index, so this field is not touched by them.
        /// </summary>
        int index;
        #endregion

        #region Costructor

        /// <summary>
        /// Main constructor. It keeps the wizard's MovingPage and the task settings, then builds
        /// the XAML controls. No template folder is read here; that waits for the Loaded event.
        /// </summary>
        public MappingPage(MovingPage movingPage, TaskSettings settings)
        {
            // Stored before InitializeComponent, so the settings are in place by the time any
            // control raises an event.
            _movingPage = movingPage;
            _taskSettings = settings;
            InitializeComponent();
        }

        /// <summary>
        /// Builds the controls without settings, so _taskSettings keeps its default value and Load
        /// and Save have no Lookup to work with.
        /// </summary>
        public MappingPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores the settings and builds the controls; the view name is not kept and _movingPage
        /// keeps its default value.
        /// </summary>
        public MappingPage(string viewName, TaskSettings settings)
        {
            _taskSettings = settings;
            InitializeComponent();
        }


        #endregion

        #region public methods

        /// <summary>
        /// Copies the stored choices from _taskSettings.Lookup into the controls. Each template
        /// name is looked up by exact text in its combo's Items, so the combos must already be
        /// filled; MappingPage_Loaded calls both loaders first. A name not found gives -1, which
        /// falls back to index 0 and leaves the Yes radio button unchecked. Any exception ends the
        /// method early and is only logged, leaving the remaining controls as the loaders left
        /// them.
        /// </summary>
        public void Load()
        {
            int index = 0;
            try
            {
                // Running-user mapping takes priority over a stored template or account name. Both
                // are ignored, and cboUserMapping ends on index 0.
                if (_taskSettings.Lookup.MapToRunningUser == true)
                {
                    MapCurrentUserRadioButton.IsChecked = true;
                }
                else if (!string.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName))
                {
                    // Example: with user items [A, B] and a stored name B, index is 1, Yes is
                    // checked and the template panel is enabled in place of the text box. A stored
                    // name C gives -1, which becomes 0 with no radio button changed.
                    index = cboUserMapping.Items.IndexOf(_taskSettings.Lookup.UserTemplateName);

                    if (index == -1)
                        index = 0;
                    else
                    {
                        // Only a found template checks Yes. The text box is disabled because the
                        // account comes from the template instead.
                        YesToUserOption.IsChecked = true;
                        UserTextBox.IsEnabled = false;
                        UserPanel.IsEnabled = true;
                    }
                }
                else
                {
                    // With no running user and no template, an explicit account is used. The
                    // stored name is shown, or, when none is stored, the current Windows domain
                    // and user joined by the Local.Language.DOUBLEBACKSLASH separator.
                    NoToUserOption.IsChecked = true;
                    if (String.IsNullOrEmpty(_taskSettings.Lookup.MappedUserName))
                    {
                        UserTextBox.Text = Environment.UserDomainName + Local.Language.DOUBLEBACKSLASH + Environment.UserName;
                    }
                    else
                    {
                        UserTextBox.Text = _taskSettings.Lookup.MappedUserName;
                    }
                }

                // Applied once after all three user branches, so every branch ends with a
                // selection: index 0 unless a stored template was found.
                cboUserMapping.SelectedIndex = index;

                // Domain template: an empty or unknown stored name selects index 0, which
                // LoadTemplates fills with the NONE entry. A match checks Yes and enables
                // DomainOption.
                if (string.IsNullOrEmpty(_taskSettings.Lookup.DomainTemplateName))
                {
                    index = 0;
                }
                else
                {
                    index = cboDomainMapping.Items.IndexOf(_taskSettings.Lookup.DomainTemplateName);

                    if (index == -1)
                        index = 0;
                    else
                    {
                        // DomainOption is the panel holding the domain combo; enabling it here
                        // matches what YesToDomainOption_Click does on a click.
                        YesToDomainOption.IsChecked = true;
                        DomainOption.IsEnabled = true;
                    }
                }
                cboDomainMapping.SelectedIndex = index;

                // for Column Mapping
                if (string.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate))
                {
                    // With no stored template, the IsColumnMappingYes flag decides which name is
                    // looked up: the default template name when the flag is set, otherwise the
                    // stored empty name, which finds nothing unless some item is empty. Both
                    // branches disable MapUsingGrid and check No when the lookup fails. Example:
                    // flag true and the default template listed at index 2 gives index 2, Yes
                    // checked and ColumnGrid enabled.
                    if (_taskSettings.IsColumnMappingYes == true)
                    {
                        // The default template's name is looked up directly, so it is preselected
                        // even though no template name was stored.
                        index = columnMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                        MapUsingGrid.IsEnabled = false;

                        if (index == -1)
                        {
                            index = 0;
                            NoToColumnOption.IsChecked = true;
                        }
                        else
                        {
                            YesToColumnOption.IsChecked = true;
                            ColumnGrid.IsEnabled = true;
                        }
                    }
                    else
                    {
                        // Looks up the stored name, which is empty on this branch; the usual
                        // result is -1, so No is checked and index 0 is selected.
                        index = columnMappingCombo.Items.IndexOf(_taskSettings.Lookup.ColumnMappingTemplate);
                        MapUsingGrid.IsEnabled = false;

                        if (index == -1)
                        {
                            index = 0;
                            NoToColumnOption.IsChecked = true;
                        }
                        else
                        {
                            YesToColumnOption.IsChecked = true;
                            ColumnGrid.IsEnabled = true;
                        }
                    }
                }
                else
                {
                    // A stored template is selected by its exact text in the combo.
                    index = columnMappingCombo.Items.IndexOf(_taskSettings.Lookup.ColumnMappingTemplate);

                    // The default and bookmarks templates are compared ignoring case. For them
                    // MapUsingGrid stays disabled; any other stored name enables it, so the
                    // internal-name or display-name choice can be changed.
                    if (string.Equals(Local.Language.defaultColumnMappingSettingsValue, _taskSettings.Lookup.ColumnMappingTemplate, StringComparison.InvariantCultureIgnoreCase) || string.Equals(Local.Language.defaultBookmarksValue, _taskSettings.Lookup.ColumnMappingTemplate, StringComparison.InvariantCultureIgnoreCase))
                    {
                        MapUsingGrid.IsEnabled = false;
                    }
                    else
                        MapUsingGrid.IsEnabled = true;

                    // An unknown name falls back to index 0 but, unlike the empty-name branch,
                    // does not check NoToColumnOption.
                    if (index == -1)
                    {
                        index = 0;
                    }
                    else
                    {
                        YesToColumnOption.IsChecked = true;
                        ColumnGrid.IsEnabled = true;
                    }
                }
                // Whichever branch ran, the resolved index is applied here.
                columnMappingCombo.SelectedIndex = index;

                // Restores the internal-name versus display-name choice. Save reads it back only
                // while MapUsingGrid is visible.
                if (_taskSettings.Lookup.UseInternalNameForMapping)
                {
                    optInternalName.IsChecked = true;
                }
                else
                    optDisplayName.IsChecked = true;

                // The list creation template, like the domain one: an empty or unknown name
                // selects index 0.
                index = listCreationCombo.Items.IndexOf(_taskSettings.Lookup.ListCreationOptionTemplateName);
                if (index == -1)
                    index = 0;
                else
                {
                    // A found list creation template checks Yes and enables its panel, matching
                    // YesToSiteAndListOption_Click.
                    YesToSiteAndListOption.IsChecked = true;
                    SiteAndListOption.IsEnabled = true;
                }
                listCreationCombo.SelectedIndex = index;

                // Permission template follows the domain rule: an empty or unknown name selects
                // index 0, and a match checks Yes and enables PermissionOption.
                if (string.IsNullOrEmpty(_taskSettings.Lookup.PermissionMappingTemplate))
                {
                    index = 0;
                }
                else
                {
                    index = permissionMappingCombo.Items.IndexOf(_taskSettings.Lookup.PermissionMappingTemplate);
                    if (index == -1)
                        index = 0;
                    else
                    {
                        YesToPermissionOption.IsChecked = true;
                        PermissionOption.IsEnabled = true;
                    }
                }
                // Index 0 is the NONE entry that LoadTemplates puts first in this combo.
                permissionMappingCombo.SelectedIndex = index;

            }
            catch (Exception ex)
            {
                // Only the exception message is logged, with an empty first argument. The caller
                // is not told that loading stopped part way.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Empty, "Mapping", ex.Message);
            }
        }

        /// <summary>
        /// Returns false after showing a warning for the first rule broken, and true otherwise.
        /// Only the user choice is checked. No requires an account name that is not blank after
        /// trimming, and Yes requires a template other than NONE, compared ignoring case.
        /// Running-user mapping needs no input. Example: an empty user mapping folder makes NONE
        /// the only item in cboUserMapping, so Yes cannot pass until a template file exists.
        /// </summary>
        public bool Validate()
        {

            if (NoToUserOption.IsChecked == true && string.IsNullOrEmpty(UserTextBox.Text.Trim()))
            {
                MessageBox.Show(Local.Language.validateUserName, Local.Language.dockIt, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                return false;
            }

            // The selected item's text is compared, not its index, because the user combo has no
            // NONE entry at index 0 when template files exist.
            if (YesToUserOption.IsChecked == true && string.Equals(cboUserMapping.SelectedItem.ToString(), Local.Language.NONE, StringComparison.InvariantCultureIgnoreCase))
            {
                MessageBox.Show(Local.Language.validateUserMapping, Local.Language.dockIt, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                return false;
            }
           
            return true;
        }

        /// <summary>
        /// Writes the page's choices into _taskSettings.Lookup. For the column, domain, list
        /// creation and permission combos, index 0 is the NONE entry the loaders put first, and it
        /// is stored as an empty string; any other index stores the item's text. An exception stops
        /// the remaining writes and is only logged, so the later settings keep their earlier
        /// values.
        /// </summary>
        public void Save()
        {
            // The selected text is read before the try block. With no selection it stays an empty
            // string instead of throwing.
            string currentColumnMappingSettings = "";
            int index = -1;
            if (columnMappingCombo.SelectedItem != null)
            {
                currentColumnMappingSettings = columnMappingCombo.SelectedItem.ToString();
            }
            try
            {
                //For Column Mapping
                index = columnMappingCombo.SelectedIndex;
                // Choosing NONE also clears IsColumnMappingYes. Load reads that flag to decide
                // whether an empty template name should fall back to the default template.
                if (index == 0)
                {
                    _taskSettings.Lookup.ColumnMappingTemplate = "";

                    _taskSettings.IsColumnMappingYes = false;

                }
                else
                {
                    // The selected item's text is stored, so Load can find it again by exact text
                    // as long as the same file is still listed.
                    _taskSettings.Lookup.ColumnMappingTemplate = currentColumnMappingSettings;
                }

                // Reset before the user branches so that only the Yes branch ends with a template
                // name.
                _taskSettings.Lookup.UserTemplateName = "";
                // MappingOption is written as FirstRowAsHeader on every save; no control on this
                // page sets it.
                _taskSettings.Lookup.MappingOption = MappingOptions.FirstRowAsHeader;
                // Internal-name mapping starts false and becomes true only in the check below.
                _taskSettings.Lookup.UseInternalNameForMapping = false;

                //For Mapping Using DisplayName or InternalName
                if (MapUsingGrid.Visibility == Visibility.Visible)
                {
                    // Checked against Visibility, not IsEnabled. While MapUsingGrid is visible the
                    // radio choice is stored even if the grid is disabled. While it is hidden the
                    // value stays false.
                    if (optInternalName.IsChecked == true)
                    {
                        _taskSettings.Lookup.UseInternalNameForMapping = true;
                    }
                    else
                        _taskSettings.Lookup.UseInternalNameForMapping = false;
                }
                //For User Mapping

                if (MapCurrentUserRadioButton.IsChecked == true)
                {
                    // Running-user mapping keeps the previously stored MappedUserName. Only the
                    // Yes branch clears it and only the No branch replaces it.
                    _taskSettings.Lookup.MapToRunningUser = true;
                }
                else if (YesToUserOption.IsChecked == true)
                {
                    _taskSettings.Lookup.MapToRunningUser = false;

                    // The user combo has no leading NONE entry when template files exist, so index
                    // 0 can be a real template and is stored as is. Validate rejects the NONE
                    // entry for this choice.
                    index = cboUserMapping.SelectedIndex;
                    _taskSettings.Lookup.UserTemplateName = cboUserMapping.Items[index].ToString();

                    // Cleared so that a stale account name does not remain beside the template.
                    _taskSettings.Lookup.MappedUserName = "";
                }
                else
                {
                    _taskSettings.Lookup.MapToRunningUser = false;
                    _taskSettings.Lookup.UserTemplateName = "";
                    // The text box value is stored untrimmed, although Validate trims it for its
                    // blank check.
                    _taskSettings.Lookup.MappedUserName = UserTextBox.Text;
                }
                //For Domain Mapping

                index = cboDomainMapping.SelectedIndex;
                // Domain, list creation and permission combos follow the same rule: index 0 stores
                // an empty name, any other index stores the item's text.
                if (index == 0)
                {
                    _taskSettings.Lookup.DomainTemplateName = "";
                }
                else
                {
                    _taskSettings.Lookup.DomainTemplateName = cboDomainMapping.Items[index].ToString();
                }

                //For List Creation Option

                index = listCreationCombo.SelectedIndex;
                if (index == 0)
                {
                    _taskSettings.Lookup.ListCreationOptionTemplateName = "";
                }
                else
                {
                    _taskSettings.Lookup.ListCreationOptionTemplateName = listCreationCombo.Items[index].ToString();
                }

                // For permission mapping
                index = permissionMappingCombo.SelectedIndex;
                if (index == 0)
                {
                    _taskSettings.Lookup.PermissionMappingTemplate = "";
                }
                else
                {
                    _taskSettings.Lookup.PermissionMappingTemplate = permissionMappingCombo.Items[index].ToString();
                }
            }
            catch (Exception ex)
            {
                // Logs under the INFORMATION and MAPPING labels; settings written before the
                // failure stay changed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.INFORMATION, Local.Language.MAPPING, ex.Message);
            }
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// Fills columnMappingCombo from the column mapping folder, makes sure the default column
        /// template and the bookmarks template exist, then makes sure a default permission template
        /// exists. File names are listed with the XML extension text and the Local.Language.VMO
        /// text removed. The two column template stages each have their own try, so a failure
        /// building the default template still lets the bookmarks template be written. It must run
        /// before Load, which selects stored names from these items.
        /// </summary>
        public void LoadColumnMappingTemplate()
        {
            try
            {
                string[] paths = new string[0];
                // When the folder is missing, the combo is not cleared and keeps whatever items it
                // already had.
                if (Directory.Exists(TaskManagerBase.ColumnMappingFolderPath))
                {
                    paths = Directory.GetFiles(TaskManagerBase.ColumnMappingFolderPath);

                    this.columnMappingCombo.Items.Clear();

                    // NONE goes first so that index 0 means no column template, which is what Save
                    // relies on.
                    columnMappingCombo.Items.Add(Local.Language.NONE);

                    if (paths.Length != 0)
                    {
                        foreach (string path in paths)
                        {
                            // Only the file name is kept; the folder part of the path is dropped.
                            string data = new FileInfo(path.ToString()).Name;

                            // Replace removes the text wherever it appears in the name, not only
                            // at the end, so two files that differ only in that text give the same
                            // entry.
                            data = data.Replace(Local.Language.XMLFILEEXTENTION, "");

                            data = data.Replace(Local.Language.VMO, "");
                            columnMappingCombo.Items.Add(data);
                        }
                        // Preselects the default template if a file for it was listed. Otherwise
                        // IndexOf gives -1, which clears the selection until the block below adds
                        // and selects it.
                        columnMappingCombo.SelectedIndex = columnMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                    }
                }
                // Runs when the folder is missing or no default template was listed. The inner
                // check stops a default that is already listed from being rebuilt when only the
                // folder test is true.
                if (!Directory.Exists(TaskManagerBase.ColumnMappingFolderPath) || !columnMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                {
                    try
                    {

                        if (!columnMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                        {

                            // Builds the default column template. All eight created and modified
                            // date and user fields, plus the discussion board date, are imported
                            // with the UsingDockitFieldRule option. Content types and check-in
                            // comments use UsingDefaultValue, the check-in comment text is empty,
                            // and every field gets ALTERNATEFIELD as its alternate field.
                            _mappingSettings = MappingSettings.CreateInstance(Local.Language.defaultColumnMappingSettingsValue, false);
                            _mappingSettings.MetadataSettings.ImportFileCreatedDate = true;
                            _mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.FileCreatedDate = Local.Language.CREATED;
                            _mappingSettings.MetadataSettings.AlternateFileCreatedDate = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.ImportFileModifiedDate = true;
                            _mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.FileModifiedDate = Local.Language.MFILEModified;
                            _mappingSettings.MetadataSettings.AlternateFileModifiedDate = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.ImportFolderCreatedDate = true;
                            _mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.FolderCreatedDate = Local.Language.CREATED;
                            _mappingSettings.MetadataSettings.AlternateFolderCreatedDate = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.ImportFolderModifiedDate = true;
                            _mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.FolderModifiedDate = Local.Language.MFILEModified;
                            _mappingSettings.MetadataSettings.AlternateFolderModifiedDate = Local.Language.ALTERNATEFIELD;

                            // The four created-by and modified-by values take the same user field
                            // rule, so files and folders are treated alike in this template.
                            _mappingSettings.MetadataSettings.ImportFileCreatedBy = true;
                            _mappingSettings.MetadataSettings.FileCreatedBy = Local.Language.MFILECREATEDBY;
                            _mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.AlternateFileCreatedBy = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.ImportFolderCreatedBy = true;
                            _mappingSettings.MetadataSettings.FolderCreatedBy = Local.Language.MFILECREATEDBY;
                            _mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.AlternateFolderCreatedBy = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.ImportFileModifiedBy = true;
                            _mappingSettings.MetadataSettings.FileModifiedBy = Local.Language.MFILEMODIFIEDBY;
                            _mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.AlternateFileModifiedBy = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.ImportFolderModifiedBy = true;
                            _mappingSettings.MetadataSettings.FolderModifiedBy = Local.Language.MFILEMODIFIEDBY;
                            _mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.AlternateFolderModifiedBy = Local.Language.ALTERNATEFIELD;

                            // Content type and check-in comment settings have no import flag here;
                            // they are driven only by their option values.
                            _mappingSettings.MetadataSettings.FileContentType = Local.Language.CONTENTTYPE;
                            _mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                            _mappingSettings.MetadataSettings.AlternateFileContentType = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.FolderContentType = Local.Language.CONTENTTYPE;
                            _mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                            _mappingSettings.MetadataSettings.AlternateFolderContentType = Local.Language.ALTERNATEFIELD;

                            _mappingSettings.MetadataSettings.CheckInComments = "";
                            _mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.UsingDefaultValue;
                            _mappingSettings.MetadataSettings.AlternateCheckInComments = Local.Language.ALTERNATEFIELD;
                            _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = Local.Language.DISCUSSIONBYLASTUPDATEDDATE;
                            _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                            _mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = true;
                            _mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = Local.Language.ALTERNATEFIELD;
                            
                            // Saved before the name is added to the combo, so a failed save skips
                            // the add and the catch below logs the error.
                            _mappingSettings.Save();

                            columnMappingCombo.Items.Add(Local.Language.defaultColumnMappingSettingsValue);
                        }

                        // Selects the default whether it was just created or was already listed.
                        columnMappingCombo.SelectedIndex = columnMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                    }
                    catch (Exception ex)
                    {
                        // Logs under the FILENOTFOUND and LOADMAPPINGFILE labels, then carries on
                        // to the bookmarks stage.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOADMAPPINGFILE, ex.Message);
                    }
                }

                #region //For Existing Items Mapping

                try
                {

                    // The bookmarks template is rebuilt and saved on every call, so an earlier
                    // entry is removed first and re-added at the end. This also moves it to the
                    // last position in the combo.
                    if (columnMappingCombo.Items.Contains(Local.Language.defaultBookmarksValue))
                    {
                        columnMappingCombo.Items.Remove(Local.Language.defaultBookmarksValue);
                    }

                    // Same settings as the default template except for the file-level modified
                    // date and modified-by values. Folder values are still imported by the field
                    // rule.
                    _mappingSettings = MappingSettings.CreateInstance(Local.Language.defaultBookmarksValue, false);
                    _mappingSettings.MetadataSettings.ImportFileCreatedDate = true;
                    _mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.FileCreatedDate = Local.Language.CREATED;
                    _mappingSettings.MetadataSettings.AlternateFileCreatedDate = Local.Language.ALTERNATEFIELD;

                    // Differs from the default template: the file's modified date comes from the
                    // system date instead of being imported.
                    _mappingSettings.MetadataSettings.ImportFileModifiedDate = false;
                    _mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.UseSystemDate;
                    _mappingSettings.MetadataSettings.FileModifiedDate = Local.Language.MFILEModified;
                    _mappingSettings.MetadataSettings.AlternateFileModifiedDate = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.ImportFolderCreatedDate = true;
                    _mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.FolderCreatedDate = Local.Language.CREATED;
                    _mappingSettings.MetadataSettings.AlternateFolderCreatedDate = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.ImportFolderModifiedDate = true;
                    _mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.FolderModifiedDate = Local.Language.MFILEModified;
                    _mappingSettings.MetadataSettings.AlternateFolderModifiedDate = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.ImportFileCreatedBy = true;
                    _mappingSettings.MetadataSettings.FileCreatedBy = Local.Language.MFILECREATEDBY;
                    _mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.AlternateFileCreatedBy = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.ImportFolderCreatedBy = true;
                    _mappingSettings.MetadataSettings.FolderCreatedBy = Local.Language.MFILECREATEDBY;
                    _mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.AlternateFolderCreatedBy = Local.Language.ALTERNATEFIELD;

                    // Likewise, the file's modified-by value is set to the current user instead of
                    // being imported.
                    _mappingSettings.MetadataSettings.ImportFileModifiedBy = false;
                    _mappingSettings.MetadataSettings.FileModifiedBy = Local.Language.MFILEMODIFIEDBY;
                    _mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.UseCurrentUser;
                    _mappingSettings.MetadataSettings.AlternateFileModifiedBy = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.ImportFolderModifiedBy = true;
                    _mappingSettings.MetadataSettings.FolderModifiedBy = Local.Language.MFILEMODIFIEDBY;
                    _mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.AlternateFolderModifiedBy = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.FileContentType = Local.Language.CONTENTTYPE;
                    _mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                    _mappingSettings.MetadataSettings.AlternateFileContentType = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.FolderContentType = Local.Language.CONTENTTYPE;
                    _mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                    _mappingSettings.MetadataSettings.AlternateFolderContentType = Local.Language.ALTERNATEFIELD;

                    _mappingSettings.MetadataSettings.CheckInComments = "";
                    _mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.UsingDefaultValue;
                    _mappingSettings.MetadataSettings.AlternateCheckInComments = Local.Language.ALTERNATEFIELD;
                    _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = Local.Language.DISCUSSIONBYLASTUPDATEDDATE;
                    _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                    _mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = true;
                    _mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = Local.Language.ALTERNATEFIELD;
                    
                    // As with the default template, a failed save skips re-adding the entry, so
                    // the bookmarks template is then missing from the combo.
                    _mappingSettings.Save();

                    columnMappingCombo.Items.Add(Local.Language.defaultBookmarksValue);
                }
                catch (Exception ex)
                {
                    // Logs with an extra INFORMATION_Message argument, then goes on to the
                    // permission stage.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOADMAPPINGFILE, Local.Language.INFORMATION_Message, ex.Message);
                }

                // Add user mapping
                if (!Directory.Exists(TaskManagerBase.PermissionMappingFolderPath) || !permissionMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                {
                    // Creates the default permission template only when the permission combo does
                    // not already list it. LoadTemplates, which MappingPage_Loaded calls next,
                    // clears this combo and relists the permission folder, so the entry added here
                    // lasts only until then.
                    if (!permissionMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                    {
                        _usermappingSettings = UserMappingSettings.CreateInstance(Local.Language.defaultColumnMappingSettingsValue, false, false, true, false);

                        // User add One-By-One permission in _usermappingSettings.PermissionsMapping.PermissionsList
                        _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.ReadSite, Local.Language.Read));
                        // Four permission pairs are added in a fixed order, each pairing one
                        // Local.Language name with another.
                        _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.ReadListName, Local.Language.Owner));
                        _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.Contribute, Local.Language.NONE));
                        _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.FullControl, Local.Language.Write));
                        // Saved before the name is added to the combo, so an exception here skips
                        // the add and reaches the outer catch.
                        _usermappingSettings.Save(false, false, true);

                        permissionMappingCombo.Items.Add(Local.Language.defaultColumnMappingSettingsValue);
                    }
                    // Selects the default permission entry, whether it was just created or was
                    // already listed.
                    permissionMappingCombo.SelectedIndex = permissionMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Catches folder and permission-stage failures. The column combo keeps whatever
                // was added before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOAD_MAPPING_TEMPLATE, ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds the domain, user, list creation and permission combos from their folders under
        /// TaskManagerBase. The domain, list creation and permission lists start with NONE, so
        /// their index 0 means no template. The user list gets NONE only when its folder is missing
        /// or empty. The finally block selects index 0 in all four combos even when listing fails,
        /// and Load later replaces these selections with the stored ones.
        /// </summary>
        public void LoadTemplates()
        {
            try
            {
                string[] paths = new string[] { };
                string[] userPaths = new string[] { };
                string[] domainPaths = new string[] { };
                string[] permissionMappingPaths = new string[] { };
                string[] userMappingPaths = new string[] { };
                // All four combos are cleared and their NONE entries added before any folder is
                // read, so a failed folder read still leaves those entries in place.
                this.cboDomainMapping.Items.Clear();

                this.cboDomainMapping.Items.Add(Local.Language.NONE);

                this.cboUserMapping.Items.Clear();

                this.listCreationCombo.Items.Clear();

                listCreationCombo.Items.Add(Local.Language.NONE);

                this.permissionMappingCombo.Items.Clear();

                permissionMappingCombo.Items.Add(Local.Language.NONE);
                // A missing domain folder leaves only NONE in the domain combo.
                if (Directory.Exists(TaskManagerBase.DomainMappingFolderPath))
                {
                    paths = Directory.GetFiles(TaskManagerBase.DomainMappingFolderPath);
                    if (paths.Length != 0)
                    {
                        foreach (string path in paths)
                        {
                            string data = new FileInfo(path).Name;
                            // Domain and user names drop the XML extension text wherever it
                            // appears in the name.
                            data = data.Replace(Local.Language.XMLFILEEXTENTION, "");
                            cboDomainMapping.Items.Add(data);
                        }
                    }
                }
                // get Permission format list
                if (Directory.Exists(TaskManagerBase.PermissionMappingFolderPath))
                {
                    permissionMappingPaths = Directory.GetFiles(TaskManagerBase.PermissionMappingFolderPath);
                    if (permissionMappingPaths.Length != 0)
                    {
                        foreach (string path in permissionMappingPaths)
                        {
                            FileInfo objFlInfo = new FileInfo(path);
                            // Permission and list creation names drop the file's own extension,
                            // whatever it is. Because Replace is used, the same text elsewhere in
                            // the name is removed too. Example: Team.perm.xml has extension .xml
                            // and is listed as Team.perm.
                            string data = objFlInfo.Name.Replace(objFlInfo.Extension, "");
                            permissionMappingCombo.Items.Add(data);
                        }
                    }
                }


                // List creation templates are named the same way as permission templates, using
                // the file's own extension.
                if (Directory.Exists(TaskManagerBase.ListCreationOptionFolderPath))
                {
                    paths = Directory.GetFiles(TaskManagerBase.ListCreationOptionFolderPath);

                    if (paths.Length != 0)
                    {
                        foreach (string path in paths)
                        {
                            FileInfo objFlInfo = new FileInfo(path);
                            string data = objFlInfo.Name.Replace(objFlInfo.Extension, "");

                            listCreationCombo.Items.Add(data);
                        }
                    }
                }

                // for user mapping"


                if (Directory.Exists(TaskManagerBase.UserMappingFolderpath))
                {
                    // Unlike the other three combos, the user list gets no NONE entry in front of
                    // the templates, so index 0 selects the first template file found.
                    userPaths = Directory.GetFiles(TaskManagerBase.UserMappingFolderpath);
                    if (userPaths.Length != 0)
                    {
                        foreach (string path in userPaths)
                        {
                            string data = new FileInfo(path).Name;
                            data = data.Replace(Local.Language.XMLFILEEXTENTION, "");
                            cboUserMapping.Items.Add(data);
                        }
                    }
                    else
                    {
                        // NONE is the only user item when no templates exist, and Validate rejects
                        // that entry for the Yes choice.
                        cboUserMapping.Items.Add(Local.Language.NONE);
                    }
                }
                else
                {
                    cboUserMapping.Items.Add(Local.Language.NONE);
                }
            }
            catch (Exception ex)
            {
                // Logs the failure. The finally block below still runs, so selection is reset even
                // after a partial load.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOADMAPPINGFILE, ex.Message);
            }
            finally
            {
                // Runs even after an exception, so each combo ends on its first entry. Load then
                // picks the stored template when it finds one.
                this.cboDomainMapping.SelectedIndex = 0;
                this.cboUserMapping.SelectedIndex = 0;
                this.listCreationCombo.SelectedIndex = 0;
                this.permissionMappingCombo.SelectedIndex = 0;
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Handles a process start notification by name. LOAD_COLUMN_MAPPING_TEMPLATES repeats the
        /// work of LoadColumnMappingTemplate and LOAD_TEMPLATES the work of LoadTemplates, line for
        /// line, and any other name does nothing. A change to either method has to be copied here
        /// so both paths give the same combos and template files.
        /// </summary>
        void processStatusUpdater_ProcessStart(object sender, ProcessStartEventArgs e)
        {
            string name = e.ProcessName;

            // Same steps and order as LoadColumnMappingTemplate: list the folder, ensure the
            // default template, rebuild the bookmarks template, then ensure the default permission
            // template.
            if (name == Local.Language.LOAD_COLUMN_MAPPING_TEMPLATES)
            {
                try
                {
                    string[] paths = new string[0];
                    if (Directory.Exists(TaskManagerBase.ColumnMappingFolderPath))
                    {
                        paths = Directory.GetFiles(TaskManagerBase.ColumnMappingFolderPath);

                        // As in LoadColumnMappingTemplate, the combo is cleared only when the
                        // folder exists.
                        this.columnMappingCombo.Items.Clear();

                        columnMappingCombo.Items.Add(Local.Language.NONE);

                        if (paths.Length != 0)
                        {
                            foreach (string path in paths)
                            {
                                string data = new FileInfo(path.ToString()).Name;

                                data = data.Replace(Local.Language.XMLFILEEXTENTION, "");

                                data = data.Replace(Local.Language.VMO, "");
                                columnMappingCombo.Items.Add(data);
                            }
                            columnMappingCombo.SelectedIndex = columnMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                        }
                    }
                    // Builds the default only when the folder is missing or the default is not
                    // listed, as in the method version.
                    if (!Directory.Exists(TaskManagerBase.ColumnMappingFolderPath) || !columnMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                    {
                        try
                        {

                            if (!columnMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                            {

                                // Writes the same default template as LoadColumnMappingTemplate. A
                                // difference between the two copies would give different files
                                // depending on which path ran.
                                _mappingSettings = MappingSettings.CreateInstance(Local.Language.defaultColumnMappingSettingsValue, false);
                                _mappingSettings.MetadataSettings.ImportFileCreatedDate = true;
                                _mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.FileCreatedDate = Local.Language.CREATED;
                                _mappingSettings.MetadataSettings.AlternateFileCreatedDate = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFileModifiedDate = true;
                                _mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.FileModifiedDate = Local.Language.MFILEModified;
                                _mappingSettings.MetadataSettings.AlternateFileModifiedDate = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFolderCreatedDate = true;
                                _mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.FolderCreatedDate = Local.Language.CREATED;
                                _mappingSettings.MetadataSettings.AlternateFolderCreatedDate = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFolderModifiedDate = true;
                                _mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.FolderModifiedDate = Local.Language.MFILEModified;
                                _mappingSettings.MetadataSettings.AlternateFolderModifiedDate = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFileCreatedBy = true;
                                _mappingSettings.MetadataSettings.FileCreatedBy = Local.Language.MFILECREATEDBY;
                                _mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.AlternateFileCreatedBy = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFolderCreatedBy = true;
                                _mappingSettings.MetadataSettings.FolderCreatedBy = Local.Language.MFILECREATEDBY;
                                _mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.AlternateFolderCreatedBy = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFileModifiedBy = true;
                                _mappingSettings.MetadataSettings.FileModifiedBy = Local.Language.MFILEMODIFIEDBY;
                                _mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.AlternateFileModifiedBy = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.ImportFolderModifiedBy = true;
                                _mappingSettings.MetadataSettings.FolderModifiedBy = Local.Language.MFILEMODIFIEDBY;
                                _mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.AlternateFolderModifiedBy = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.FileContentType = Local.Language.CONTENTTYPE;
                                _mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                                _mappingSettings.MetadataSettings.AlternateFileContentType = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.FolderContentType = Local.Language.CONTENTTYPE;
                                _mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                                _mappingSettings.MetadataSettings.AlternateFolderContentType = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.CheckInComments = "";
                                _mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.UsingDefaultValue;
                                _mappingSettings.MetadataSettings.AlternateCheckInComments = Local.Language.ALTERNATEFIELD;

                                _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = Local.Language.DISCUSSIONBYLASTUPDATEDDATE;
                                _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                                _mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = true;
                                _mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = Local.Language.ALTERNATEFIELD;
                                
                                _mappingSettings.Save();

                                columnMappingCombo.Items.Add(Local.Language.defaultColumnMappingSettingsValue);
                            }

                            // Selects the default whether it was just created or already listed.
                            columnMappingCombo.SelectedIndex = columnMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOADMAPPINGFILE, ex.Message);
                        }
                    }

                    #region //For Existing Items Mapping

                    try
                    {

                        // Removed and re-added so the rebuilt bookmarks template appears once, at
                        // the end of the list.
                        if (columnMappingCombo.Items.Contains(Local.Language.defaultBookmarksValue))
                        {
                            columnMappingCombo.Items.Remove(Local.Language.defaultBookmarksValue);
                        }

                        // Rebuilds the bookmarks template with the same two file-level differences
                        // as in LoadColumnMappingTemplate: system date and current user instead of
                        // imported values.
                        _mappingSettings = MappingSettings.CreateInstance(Local.Language.defaultBookmarksValue, false);
                        _mappingSettings.MetadataSettings.ImportFileCreatedDate = true;
                        _mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.FileCreatedDate = Local.Language.CREATED;
                        _mappingSettings.MetadataSettings.AlternateFileCreatedDate = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFileModifiedDate = false;
                        _mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.UseSystemDate;
                        _mappingSettings.MetadataSettings.FileModifiedDate = Local.Language.MFILEModified;
                        _mappingSettings.MetadataSettings.AlternateFileModifiedDate = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFolderCreatedDate = true;
                        _mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.FolderCreatedDate = Local.Language.CREATED;
                        _mappingSettings.MetadataSettings.AlternateFolderCreatedDate = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFolderModifiedDate = true;
                        _mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.FolderModifiedDate = Local.Language.MFILEModified;
                        _mappingSettings.MetadataSettings.AlternateFolderModifiedDate = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFileCreatedBy = true;
                        _mappingSettings.MetadataSettings.FileCreatedBy = Local.Language.MFILECREATEDBY;
                        _mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.AlternateFileCreatedBy = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFolderCreatedBy = true;
                        _mappingSettings.MetadataSettings.FolderCreatedBy = Local.Language.MFILECREATEDBY;
                        _mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.AlternateFolderCreatedBy = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFileModifiedBy = false;
                        _mappingSettings.MetadataSettings.FileModifiedBy = Local.Language.MFILEMODIFIEDBY;
                        _mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.UseCurrentUser;
                        _mappingSettings.MetadataSettings.AlternateFileModifiedBy = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.ImportFolderModifiedBy = true;
                        _mappingSettings.MetadataSettings.FolderModifiedBy = Local.Language.MFILEMODIFIEDBY;
                        _mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.AlternateFolderModifiedBy = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.FileContentType = Local.Language.CONTENTTYPE;
                        _mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                        _mappingSettings.MetadataSettings.AlternateFileContentType = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.FolderContentType = Local.Language.CONTENTTYPE;
                        _mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.UsingDefaultValue;
                        _mappingSettings.MetadataSettings.AlternateFolderContentType = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.CheckInComments = "";
                        _mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.UsingDefaultValue;
                        _mappingSettings.MetadataSettings.AlternateCheckInComments = Local.Language.ALTERNATEFIELD;

                        _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = Local.Language.DISCUSSIONBYLASTUPDATEDDATE;
                        _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.UsingDockitFieldRule;
                        _mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = true;
                        _mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = Local.Language.ALTERNATEFIELD;
                        
                        _mappingSettings.Save();

                        columnMappingCombo.Items.Add(Local.Language.defaultBookmarksValue);
                    }
                    catch (Exception ex)
                    {
                        // Logs the failure and continues to the permission stage, as the method
                        // version does.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOADMAPPINGFILE, Local.Language.INFORMATION_Message, ex.Message);
                    }

                    // Add user mapping
                    if (!Directory.Exists(TaskManagerBase.PermissionMappingFolderPath) || !permissionMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                    {
                        // Creates the permission default only when the combo lacks it; a later
                        // LOAD_TEMPLATES run rebuilds this combo from the folder.
                        if (!permissionMappingCombo.Items.Contains(Local.Language.defaultColumnMappingSettingsValue))
                        {
                            // Default permission template as in LoadColumnMappingTemplate, with
                            // the same four pairs in the same order.
                            _usermappingSettings = UserMappingSettings.CreateInstance(Local.Language.defaultColumnMappingSettingsValue, false, false, true, false);

                            // User add One-By-One permission in _usermappingSettings.PermissionsMapping.PermissionsList
                            _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.ReadSite, Local.Language.Read));
                            _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.ReadListName, Local.Language.Owner));
                            _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.Contribute, Local.Language.NONE));
                            _usermappingSettings.PermissionsMapping.PermissionsList.Add(new MappingPermissions(Local.Language.FullControl, Local.Language.Write));
                            _usermappingSettings.Save(false, false, true);

                            permissionMappingCombo.Items.Add(Local.Language.defaultColumnMappingSettingsValue);
                        }
                        permissionMappingCombo.SelectedIndex = permissionMappingCombo.Items.IndexOf(Local.Language.defaultColumnMappingSettingsValue);
                    }
                    #endregion
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOAD_MAPPING_TEMPLATE, ex.Message);
                }
            }
            else if (name == Local.Language.LOAD_TEMPLATES)
            {
                try
                {
                    string[] paths = new string[] { };
                    string[] userPaths = new string[] { };
                    string[] domainPaths = new string[] { };
                    string[] permissionMappingPaths = new string[] { };
                    string[] userMappingPaths = new string[] { };
                    // As in LoadTemplates, the combos are cleared and their NONE entries added
                    // before any folder is read.
                    this.cboDomainMapping.Items.Clear();

                    this.cboDomainMapping.Items.Add(Local.Language.NONE);

                    this.cboUserMapping.Items.Clear();

                    this.listCreationCombo.Items.Clear();

                    listCreationCombo.Items.Add(Local.Language.NONE);

                    this.permissionMappingCombo.Items.Clear();

                    permissionMappingCombo.Items.Add(Local.Language.NONE);
                    if (Directory.Exists(TaskManagerBase.DomainMappingFolderPath))
                    {
                        paths = Directory.GetFiles(TaskManagerBase.DomainMappingFolderPath);
                        if (paths.Length != 0)
                        {
                            foreach (string path in paths)
                            {
                                string data = new FileInfo(path).Name;
                                data = data.Replace(Local.Language.XMLFILEEXTENTION, "");
                                cboDomainMapping.Items.Add(data);
                            }
                        }
                    }
                    // get Permission format list
                    if (Directory.Exists(TaskManagerBase.PermissionMappingFolderPath))
                    {
                        permissionMappingPaths = Directory.GetFiles(TaskManagerBase.PermissionMappingFolderPath);
                        if (permissionMappingPaths.Length != 0)
                        {
                            foreach (string path in permissionMappingPaths)
                            {
                                FileInfo objFlInfo = new FileInfo(path);
                                // The file's own extension is removed wherever that text appears
                                // in the name.
                                string data = objFlInfo.Name.Replace(objFlInfo.Extension, "");
                                permissionMappingCombo.Items.Add(data);
                            }
                        }
                    }


                    if (Directory.Exists(TaskManagerBase.ListCreationOptionFolderPath))
                    {
                        paths = Directory.GetFiles(TaskManagerBase.ListCreationOptionFolderPath);

                        if (paths.Length != 0)
                        {
                            foreach (string path in paths)
                            {
                                FileInfo objFlInfo = new FileInfo(path);
                                string data = objFlInfo.Name.Replace(objFlInfo.Extension, "");

                                listCreationCombo.Items.Add(data);
                            }
                        }
                    }

                    // for user mapping"
                    if (Directory.Exists(TaskManagerBase.UserMappingFolderpath))
                    {
                        // User templates again get no leading NONE entry unless the folder is
                        // missing or empty.
                        userPaths = Directory.GetFiles(TaskManagerBase.UserMappingFolderpath);
                        if (userPaths.Length != 0)
                        {
                            foreach (string path in userPaths)
                            {
                                string data = new FileInfo(path).Name;
                                data = data.Replace(Local.Language.XMLFILEEXTENTION, "");
                                cboUserMapping.Items.Add(data);
                            }
                        }
                        else
                        {
                            cboUserMapping.Items.Add(Local.Language.NONE);
                        }
                    }
                    else
                    {
                        cboUserMapping.Items.Add(Local.Language.NONE);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.FILENOTFOUND, Local.Language.LOADMAPPINGFILE, ex.Message);
                }
                finally
                {
                    // Runs after success or failure, so each combo ends on its first entry.
                    this.cboDomainMapping.SelectedIndex = 0;
                    this.cboUserMapping.SelectedIndex = 0;
                    this.listCreationCombo.SelectedIndex = 0;
                    this.permissionMappingCombo.SelectedIndex = 0;
                }
            }
        }


        /// <summary>
        /// For Managing the templates
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ManageTemplateButton_Click(object sender, RoutedEventArgs e)
        {
            // Remembers each combo's displayed text, then reselects the item with that exact text,
            // falling back to index 0 when none matches. Example: if the column combo shows
            // Contract and Contract is item 3, item 3 is selected again; if the text matches no
            // item, the first entry is selected, which is NONE wherever the loaders put it first.
            string userTemplateName = cboUserMapping.Text;
            string domainTemplateName = cboDomainMapping.Text;

            string columnMappingTemplateName = columnMappingCombo.Text;
            string listCreationTemplateName = listCreationCombo.Text;
            string permissionTemplatename = permissionMappingCombo.Text;

            // Setting the index from IndexOf can give -1; the check below turns that into 0 so a
            // selection always remains when the combo has items.
            columnMappingCombo.SelectedIndex = columnMappingCombo.Items.IndexOf(columnMappingTemplateName);
            if (columnMappingCombo.SelectedIndex == -1)
                columnMappingCombo.SelectedIndex = 0;

            // The user combo follows the same rule, although its index 0 may be a real template
            // rather than NONE.
            cboUserMapping.SelectedIndex = cboUserMapping.Items.IndexOf(userTemplateName);
            if (cboUserMapping.SelectedIndex == -1)
                cboUserMapping.SelectedIndex = 0;

            cboDomainMapping.SelectedIndex = cboDomainMapping.Items.IndexOf(domainTemplateName);
            if (cboDomainMapping.SelectedIndex == -1)
                cboDomainMapping.SelectedIndex = 0;

            // Permission and list creation combos are restored last by the same text match.
            permissionMappingCombo.SelectedIndex = permissionMappingCombo.Items.IndexOf(permissionTemplatename);
            if (permissionMappingCombo.SelectedIndex == -1)
                permissionMappingCombo.SelectedIndex = 0;

            listCreationCombo.SelectedIndex = listCreationCombo.Items.IndexOf(listCreationTemplateName);
            if (listCreationCombo.SelectedIndex == -1)
                listCreationCombo.SelectedIndex = 0;
        }
        /// <summary>
        /// For List Creation
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>

        private void listCreationCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Index 0 is the NONE entry that LoadTemplates puts first, so TextBlock5 is shown only
            // while no list creation template is chosen.
            if (listCreationCombo.SelectedIndex == 0)
            {
                TextBlock5.Visibility = Visibility.Visible;
            }
            else
                TextBlock5.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// For Column Mapping
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void columnMappingCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // This first check disables the name-choice grid for the default and bookmarks
            // templates, compared ignoring case, and enables it for any other text.
            if (string.Equals(columnMappingCombo.Text, Local.Language.defaultColumnMappingSettingsValue, StringComparison.InvariantCultureIgnoreCase) || string.Equals(columnMappingCombo.Text, Local.Language.defaultBookmarksValue, StringComparison.InvariantCultureIgnoreCase))
            {
                MapUsingGrid.IsEnabled = false;
            }
            else
                MapUsingGrid.IsEnabled = true;

            if ((columnMappingCombo.SelectedIndex).ToString() == Local.Language.NONE)
            {
                MapUsingGrid.IsEnabled = true;
            }
            if ((columnMappingCombo.SelectedIndex).ToString() != Local.Language.NONE)
            {
                MapUsingGrid.IsEnabled = false;
            }
        }

        /// <summary>
        /// Does its work only while NoToDomainOption is checked. The sender decides which controls
        /// are updated, and each branch acts only if the sender's own radio button is checked. When
        /// NoToDomainOption is not checked but IsChecked is false, DomainOption is re-enabled; a
        /// null IsChecked changes nothing.
        /// </summary>
        private void NoToDomainOption_Click(object sender, RoutedEventArgs e)
        {
            if (NoToDomainOption.IsChecked == true)
            {
                try
                {
                    // The Yes branch inside this handler only enables the domain panel; it does
                    // not change the combo's selection.
                    if (sender == YesToDomainOption)
                    {
                        if (YesToDomainOption.IsChecked == true)
                        {
                            DomainOption.IsEnabled = true;
                        }
                    }
                    if (sender == NoToDomainOption)
                    {
                        if (NoToDomainOption.IsChecked == true)
                        {
                            // Selects the NONE entry by its text. If NONE is not listed, IndexOf
                            // gives -1 and the selection is cleared. The Count check only skips
                            // the assignment when the combo is empty.
                            index = cboDomainMapping.Items.IndexOf(Local.Language.NONE);
                            if (cboDomainMapping.Items.Count > 0)
                            {
                                cboDomainMapping.SelectedIndex = index;
                            }

                            DomainOption.IsEnabled = false;
                        }
                    }


                    // User branches: No enables only the text box, Yes only the template panel,
                    // and running-user mapping neither.
                    if (sender == NoToUserOption)
                    {
                        if (NoToUserOption.IsChecked == true)
                        {
                            UserPanel.IsEnabled = false;
                            UserTextBox.IsEnabled = true;
                        }
                    }

                    if (sender == YesToUserOption)
                    {
                        if (YesToUserOption.IsChecked == true)
                        {
                            UserPanel.IsEnabled = true;
                            UserTextBox.IsEnabled = false;
                        }
                    }
                    if (sender == MapCurrentUserRadioButton)
                    {
                        if (MapCurrentUserRadioButton.IsChecked == true)
                        {
                            UserPanel.IsEnabled = false;
                            UserTextBox.IsEnabled = false;
                        }
                    }
                    // Same NONE lookup as for the domain combo, then the permission panel is
                    // disabled.
                    if (sender == NoToPermissionOption)
                    {
                        if (NoToPermissionOption.IsChecked == true)
                        {
                            
                            index = permissionMappingCombo.Items.IndexOf(Local.Language.NONE);
                            if (permissionMappingCombo.Items.Count > 0)
                            {
                                permissionMappingCombo.SelectedIndex = index;
                            }
                            PermissionOption.IsEnabled = false;
                        }
                    }
                    if (sender == YesToPermissionOption)
                    {
                        if (YesToPermissionOption.IsChecked == true)
                        {
                            PermissionOption.IsEnabled = true;
                        }
                    }
                    if (sender == NoToColumnOption)
                    {
                        if (NoToColumnOption.IsChecked == true)
                        {
                            // Column No also disables the name-choice grid before selecting NONE,
                            // and then disables ColumnGrid.
                            index = columnMappingCombo.Items.IndexOf(Local.Language.NONE); MapUsingGrid.IsEnabled = false;
                            if (columnMappingCombo.Items.Count > 0)
                            {
                                columnMappingCombo.SelectedIndex = index;
                            }
                            ColumnGrid.IsEnabled = false;                           
                        }
                    }
                    // Column Yes only re-enables ColumnGrid; the selection stays as it was.
                    if (sender == YesToColumnOption)
                    {
                        if (YesToColumnOption.IsChecked == true)
                        {
                            ColumnGrid.IsEnabled = true;
                        }
                    }

                    if (sender == NoToSiteAndListOption)
                    {
                        if (NoToSiteAndListOption.IsChecked == true)
                        {
                            // Same NONE lookup for list creation, then SiteAndListOption is
                            // disabled.
                            index = listCreationCombo.Items.IndexOf(Local.Language.NONE);
                            if (listCreationCombo.Items.Count > 0)
                            {
                                listCreationCombo.SelectedIndex = index;
                            }
                            SiteAndListOption.IsEnabled = false;  
                        }
                    }
                    if (sender == YesToSiteAndListOption)
                    {
                        if (YesToSiteAndListOption.IsChecked == true)
                        {
                            SiteAndListOption.IsEnabled = true;
                        }
                    } 
                }
                catch (Exception ex)
                {
                    // An error in any branch is logged under the EXCLAMATION and userInfo labels
                    // and skips the remaining branches for this click.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Local.Language.EXCLAMATION, Local.Language.userInfo, ex.Message);
                }
            }
            else if (NoToDomainOption.IsChecked == false)
            {
                DomainOption.IsEnabled = true;
            }
        }

        /// <summary>
        /// Enables DomainOption while Yes is checked and disables it when unchecked; a null
        /// IsChecked changes nothing.
        /// </summary>
        private void YesToDomainOption_Click(object sender, RoutedEventArgs e)
        {
            if (YesToDomainOption.IsChecked == true)
            {
                DomainOption.IsEnabled = true;
            }
            else if (YesToDomainOption.IsChecked == false)
            {
                DomainOption.IsEnabled = false;
            }
        }

        /// <summary>
        /// A checked No disables the list creation panel, and an unchecked No re-enables it.
        /// </summary>
        private void NoToSiteAndListOption_Click(object sender, RoutedEventArgs e)
        {
            if (NoToSiteAndListOption.IsChecked == true)
            {
                SiteAndListOption.IsEnabled = false;
            }
            else if (NoToSiteAndListOption.IsChecked == false)
            {
                SiteAndListOption.IsEnabled = true;
            }
        }

        /// <summary>
        /// Inverse of NoToSiteAndListOption_Click for the same panel.
        /// </summary>
        private void YesToSiteAndListOption_Click(object sender, RoutedEventArgs e)
        {
            if (YesToSiteAndListOption.IsChecked == true)
            {
                SiteAndListOption.IsEnabled = true;
            }
            else if (YesToSiteAndListOption.IsChecked == false)
            {
                SiteAndListOption.IsEnabled = false;
            }
        }

        /// <summary>
        /// Mirror of YesToPermissionOption_Click: an unchecked No enables PermissionOption, a
        /// checked No disables it.
        /// </summary>
        private void NoToPermissionOption_Click(object sender, RoutedEventArgs e)
        {
            if (NoToPermissionOption.IsChecked == false)
            {
                PermissionOption.IsEnabled = true;
            }
            else if (NoToPermissionOption.IsChecked == true)
            {
                PermissionOption.IsEnabled = false;
            }
        }

        /// <summary>
        /// A checked Yes enables the permission panel, an unchecked Yes disables it; a null value
        /// leaves it as it is.
        /// </summary>
        private void YesToPermissionOption_Click(object sender, RoutedEventArgs e)
        {
            if (YesToPermissionOption.IsChecked == true)
            {
                PermissionOption.IsEnabled = true;
            }
            else if (YesToPermissionOption.IsChecked == false)
            {
                PermissionOption.IsEnabled = false;
            }
        }

        /// <summary>
        /// Running-user mapping needs neither an account name nor a template, so both inputs are
        /// disabled; unchecking enables both.
        /// </summary>
        private void MapCurrentUserRadioButton_Click(object sender, RoutedEventArgs e)
        {
            if (MapCurrentUserRadioButton.IsChecked == true)
            {
                this.UserTextBox.IsEnabled = false;
                this.UserPanel.IsEnabled = false;
            }
            else if (MapCurrentUserRadioButton.IsChecked == false)
            {
                this.UserTextBox.IsEnabled = true;
                this.UserPanel.IsEnabled = true;
            }
        }

        /// <summary>
        /// No means an explicit account: the text box is enabled and the template panel disabled,
        /// and an unchecked No reverses both.
        /// </summary>
        private void NoToUserOption_Click(object sender, RoutedEventArgs e)
        {
            if (NoToUserOption.IsChecked == true)
            {
                this.UserTextBox.IsEnabled = true;
                this.UserPanel.IsEnabled = false;
            }
            else if (NoToUserOption.IsChecked == false)
            {
                this.UserTextBox.IsEnabled = false;
                this.UserPanel.IsEnabled = true;
            }
        }

        /// <summary>
        /// Yes means a template, so this is the inverse of NoToUserOption_Click.
        /// </summary>
        private void YesToUserOption_Click(object sender, RoutedEventArgs e)
        {
            if (YesToUserOption.IsChecked == true)
            {
                this.UserTextBox.IsEnabled = false;
                this.UserPanel.IsEnabled = true;
            }
            else if (YesToUserOption.IsChecked == false)
            {
                this.UserTextBox.IsEnabled = true;
                this.UserPanel.IsEnabled = false;
            }
        }

        /// <summary>
        /// Toggles ColumnMappingPanel, which is a different control from the ColumnGrid that Load
        /// and NoToDomainOption_Click set.
        /// </summary>
        private void YesToColumnOption_Click(object sender, RoutedEventArgs e)
        {

            if (YesToColumnOption.IsChecked == true)
            {
                this.ColumnMappingPanel.IsEnabled = true;
            }
            else if (YesToColumnOption.IsChecked == false)
            {
                this.ColumnMappingPanel.IsEnabled = false;
            }
        }

        /// <summary>
        /// A checked No disables ColumnMappingPanel.
        /// </summary>
        private void NoToColumnOption_Click(object sender, RoutedEventArgs e)
        {
            if (NoToColumnOption.IsChecked == true)
            {
                this.ColumnMappingPanel.IsEnabled = false;
            }
            else if (NoToColumnOption.IsChecked == true)
            {
                this.ColumnMappingPanel.IsEnabled = true;
            }
        }

        /// <summary>
        /// Sets the starting enabled state of each panel from its radio button, then fills the
        /// column combo, the other four combos, and finally applies the stored settings with Load.
        /// The casts assume each listed radio button has a non-null IsChecked; a null value would
        /// throw here before any template is loaded.
        /// </summary>
        private void MappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            // MapUsingGrid starts disabled. Load re-enables it only for a stored template other
            // than the default or bookmarks one.
            this.MapUsingGrid.IsEnabled = false;
            this.UserTextBox.IsEnabled = (bool)NoToUserOption.IsChecked;
            this.UserPanel.IsEnabled = (bool)YesToUserOption.IsChecked;
            DomainOption.IsEnabled = (bool)YesToDomainOption.IsChecked;
            SiteAndListOption.IsEnabled = (bool)YesToSiteAndListOption.IsChecked;
            PermissionOption.IsEnabled = (bool)YesToPermissionOption.IsChecked;
            // Runs before LoadTemplates, so any permission entry it adds is cleared again when
            // LoadTemplates rebuilds that combo from its folder.
            LoadColumnMappingTemplate();
            LoadTemplates();
            // Called last so the stored names can be matched against the items just listed. Load's
            // checks then override the enabled states set above wherever a stored template is
            // found.
            Load();
        }
        #endregion

      
    }
}
