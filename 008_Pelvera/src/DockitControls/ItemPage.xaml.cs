/*
 * Runs a WPF page that lists mapping templates in two lists, one for on-premises and one for cloud
 * (O365) templates, and opens, saves, copies and deletes them. Clicking the configuration border
 * reads the parent MappingPage's menu selection, builds the matching editor view and view model,
 * and keeps that view in a field. SaveTemplate later reads the same field through CurentIndex, so
 * an editor must be opened before it is saved. Deleting and copying act on the list item whose
 * button was clicked, and the selected tab decides whether they target cloud templates.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DockitControls.Views;
using System.Collections.ObjectModel;
using System.Windows.Threading;
using DockitControls.ViewModel;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica;
using Pelvera.DMS;
using Pelvera.Dockit.Planner;
using Pelvera.Windows.Application;

namespace DockitControls
{
    /// <summary>
    /// Interaction logic for ItemPage.xaml
    /// </summary>
    public partial class ItemPage : System.Windows.Controls.Page
    {
        /// <summary>
        /// Item sources for the two template lists, bound in Page_Loaded. They are
        /// ObservableCollections, so items added or removed after binding show up in LstBox and
        /// O365LstBox without rebinding. MappingCollection feeds the on-premises list and
        /// O365MappingCollection the cloud list.
        /// </summary>
        public ObservableCollection<MappingModel> MappingCollection = new ObservableCollection<MappingModel>();
        public ObservableCollection<MappingModel> O365MappingCollection = new ObservableCollection<MappingModel>();
        /// <summary>
        /// Character mapping store. It starts with the cloud flag off, and Validate and
        /// DeleteTemplate replace it with a fresh instance built with the flag they need before
        /// they read or change it.
        /// </summary>
        private Pelvera.DMS.CharacterMapping m_CharacterMapping = new CharacterMapping(false);
        /// <summary>
        /// Cloud flag that Validate passes to the character mapping store when it checks
        /// NTFSAdvance index 4 for a name clash. Nothing in this page sets it, so it keeps its
        /// false default unless an owner of the page changes it.
        /// </summary>
        public bool IsO365Template = false;
        public ItemPage()
        {

            InitializeComponent();
        }
        /// <summary>
        /// Owning MappingPage. Most handlers dereference it and read its TemplateType, LbxMenu and
        /// IsO365TemplateSelected. SaveTemplate is the only method that checks it for null, and it
        /// does so only before reloading navigation.
        /// </summary>
        public MappingPage MyParent { get; set; }
        /// <summary>
        /// Set when the user opens the NewMapping entry, so that SaveTemplate saves even though the
        /// editor reports no edits. SaveTemplate clears it once the switch has run.
        /// </summary>
        public bool _isNewTemplate = false;

        private bool _isO365TabSelected = false;
        /// <summary>
        /// True when any tab other than the first is selected in tabHome, as set by
        /// tabHome_SelectionChanged. DeleteTemplate and Copy_Click use it to choose between the
        /// cloud and on-premises stores.
        /// </summary>
        public bool IsO365TabSelected
        {
            get { return _isO365TabSelected; }
            set { _isO365TabSelected = value; }
        }
        /// <summary>
        /// Binds the two collections to their list boxes when the page loads. The collections are
        /// fields, so code can fill them before this handler runs.
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            LstBox.ItemsSource = MappingCollection;
            O365LstBox.ItemsSource = O365MappingCollection;
        }

        #region MenuOperations


        /// <summary>
        /// Editor views that bdrPjtConfiguration_MouseLeftButtonUp creates and stores, one field
        /// per editor type. SaveTemplate reads the one chosen by CurentIndex, casts its DataContext
        /// to the matching view model, and checks its _isTemplateUpdated flag. A field stays null
        /// until its editor has been opened once. After that it holds the most recently opened view
        /// of that type.
        /// </summary>
        DockitControls.Views.ColumnMappingView _filecolumnmapping;

        DockitControls.Views.UserMappingView _usermapping;


        DockitControls.Views.DomainMappingView _domainmapping;
        DockitControls.Views.PermissionMappingView _permissionmapping;

        DockitControls.Views.RenamingRulesView _renamingView;

        DockitControls.Views.SiteListTemplateView _siteListTemplateView;

        DockitControls.Views.UniquecolumnvaluesView _UniqueColumnView;

        /// <summary>
        /// Settings and store objects that DeleteTemplate and Validate create for each call. They
        /// are kept in fields, but each use first assigns a new instance, so no value carries over
        /// from one call to the next.
        /// </summary>
        Pelvera.DMS.Controls.MappingSettings _columnMappingSettings;

        Pelvera.XPlica.MappingSettings _xplicamapping;

        Pelvera.DMS.Controls.PermissionsMappingSettings _permissionsMappingSettings;

        Pelvera.XPlica.UserMappingSettings _usermappingSettings;

        Pelvera.XPlica.DefaultReferenceMapping _uniqueColumnmapping;

        Pelvera.XPlica.ListTemplateOptionsManager _listCreationTemplateOptionManager;




        /// <summary>
        /// Returns false, after warning the user, when TargetTemplate clashes with an existing
        /// template of the kind chosen by selectedMappingIndex. Otherwise it returns true. For
        /// file-based kinds it builds the expected file path and tests whether the file exists. For
        /// the two store-based kinds it asks the store whether a profile with that name exists. The
        /// index layout depends on the parent's TemplateType. Example: NTFSAdvance with index 2 and
        /// name "Sales" checks ConfigFolderPath\DomainMappings_Sales.xml.
        /// </summary>
        public bool Validate(int selectedMappingIndex, string TargetTemplate)
        {
            string templatefilepath = string.Empty;
            string templatename = string.Empty;
            bool _mappingprofileNameconfilct = false;
            try
            {
                // NTFSAdvance keeps its files directly under ConfigFolderPath, with the kind as a
                // file-name prefix. Column mappings are the exception: they get their own
                // subfolder named after the template, which holds a file of the same name.
                if (MyParent.TemplateType == TemplateType.NTFSAdvance)
                {
                    switch (selectedMappingIndex)
                    {
                        case 0:
                            templatefilepath = TaskManagerBase.ConfigFolderPath + "\\ColumnMappings\\" + TargetTemplate + "\\" + TargetTemplate + ".xml";
                            break;
                        case 1:
                            templatefilepath = TaskManagerBase.ConfigFolderPath + "\\PermissionMappings_" + TargetTemplate + ".xml";
                            break;
                        case 2:
                            templatefilepath = TaskManagerBase.ConfigFolderPath + "\\DomainMappings_" + TargetTemplate + ".xml";
                            break;
                        case 3:
                            templatefilepath = TaskManagerBase.ConfigFolderPath + "\\UserMappings_" + TargetTemplate + ".xml";
                            break;

                        case 4:
                            // Character mappings live in one store, not in separate files, so
                            // templatefilepath stays empty here and only the profile lookup can
                            // report a clash. The store is rebuilt with the page's IsO365Template
                            // flag so that the matching store is searched. The lookup runs only
                            // when the store has at least one profile.
                            m_CharacterMapping = new CharacterMapping(IsO365Template);

                            if (m_CharacterMapping.Profiles().Count > 0)
                            {
                                if (m_CharacterMapping.Mappings(TargetTemplate) != null)
                                {
                                    _mappingprofileNameconfilct = true;
                                }
                            }
                            break;
                        default:
                            break;
                    }
                }
                else
                {
                    // Other template types keep one folder per kind, and each template is a file
                    // named after the template inside that folder. An index outside 0 to 5 leaves
                    // the path empty and finds no clash.
                    switch (selectedMappingIndex)
                    {
                        case 0:
                            templatefilepath = TaskManagerBase.ColumnMappingFolderPath + "\\" + TargetTemplate + ".xml";
                            break;
                        case 1:
                            templatefilepath = TaskManagerBase.UserMappingFolderpath + "\\" + TargetTemplate + ".xml";
                            break;
                        case 2:
                            templatefilepath = TaskManagerBase.DomainMappingFolderPath + "\\" + TargetTemplate + ".xml";
                            break;
                        case 3:
                            templatefilepath = TaskManagerBase.PermissionMappingFolderPath + "\\" + TargetTemplate + ".xml";
                            break;
                        case 4:
                            templatefilepath = TaskManagerBase.ListCreationOptionFolderPath + "\\" + TargetTemplate + ".xml";
                            break;
                        case 5:

                            // Unique column profiles are checked in the store chosen by the
                            // parent's IsO365TemplateSelected flag. Example: if the store holds a
                            // profile named "Sales", Mappings("Sales") is not null and the name is
                            // rejected.
                            _uniqueColumnmapping = new DefaultReferenceMapping(MyParent.IsO365TemplateSelected);
                            if (_uniqueColumnmapping.Profiles().Count > 0)
                            {
                                if (_uniqueColumnmapping.Mappings(TargetTemplate) != null)
                                {
                                    _mappingprofileNameconfilct = true;
                                }
                            }
                            break;
                        default:
                            break;
                    }
                }

                // The non-short-circuit | evaluates File.Exists even when the profile check has
                // already found a clash. File.Exists returns false for an empty path, so for the
                // store-based indexes only the profile flag decides.
                if (File.Exists(templatefilepath) | _mappingprofileNameconfilct)
                {

                    MessageBox.Show("Template name already exist, use another name.", "Dockit Configurator", MessageBoxButton.OK, MessageBoxImage.Warning);
                    return false;
                }
            }
            catch (Exception ex)
            {
                // Any exception during the check is logged and the method returns true, so the
                // caller goes on to accept the name.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Constants.message, "ItemPage.Validate-Failed to validate profile while adding new template", ex.Message);
                return true;
            }
            return true;
        }

        /// <summary>
        /// Saves the editor selected by CurentIndex and returns the page to its list view. It
        /// returns true when the flow completes, whether or not anything was written, and returns
        /// false when the name is missing, clashes, is reserved for a new template, or when an
        /// exception is thrown. A save happens only if the view reports edits or the template is
        /// new, and the user confirms. The confirmation defaults to No, and answering No skips the
        /// save but still resets the page.
        /// </summary>
        public bool SaveTemplate()
        {

            try
            {
                // The question shown for every editor kind. An empty or blank name gets its own
                // wording, so the user sees that an unnamed mapping is about to be saved.
                string _checkMessage = string.IsNullOrEmpty(mappingname.Text.Trim()) ? "Do you want to save the empty mapping?" : "Are you sure you want to save the mapping '" + mappingname.Text + "'?";

                // Trimmed names are compared without case against the reserved names
                // DefaultMapping, UnMapped, UnmappedWindowsUser and NewMapping. Example: " default
                // mapping " matches DefaultMapping when that constant has the same letters in
                // another case. A reserved name skips the whole save switch and falls through to
                // the else branch.
                if (!string.Equals(Pelvera.Dockit.Utilities.Constants.DefaultMapping, mappingname.Text.Trim(), StringComparison.InvariantCultureIgnoreCase)
               && !string.Equals(Pelvera.Dockit.Utilities.Constants.UnMapped, mappingname.Text.Trim(), StringComparison.InvariantCultureIgnoreCase)
               && !string.Equals(Pelvera.Dockit.Utilities.Constants.UnmappedWindowsUser, mappingname.Text.Trim(), StringComparison.InvariantCultureIgnoreCase)
               && !string.Equals(Pelvera.Dockit.Utilities.Constants.UnmappedWindowsUser, mappingname.Text.Trim(), StringComparison.InvariantCultureIgnoreCase)
               && !string.Equals(Pelvera.Dockit.Utilities.Constants.NewMapping, mappingname.Text.Trim(), StringComparison.InvariantCultureIgnoreCase))
                {

                    // CurentIndex uses the shifted numbering set by
                    // bdrPjtConfiguration_MouseLeftButtonUp. Cases 5 and 6 are reached only from
                    // non-NTFSAdvance menus whose selected index was 4 or 5. Each case reads the
                    // view field stored for that editor, so if that editor was never opened the
                    // field is null, the access throws, and the catch returns false.
                    switch (CurentIndex)
                    {
                        case 0:
                            // _isTemplateUpdated comes from the view, and _isNewTemplate comes
                            // from opening the NewMapping entry. Either one is enough to ask for
                            // confirmation.
                            if (_filecolumnmapping._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "Column Mapping", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    ColumnMappingViewModel columnmapping = _filecolumnmapping.DataContext as ColumnMappingViewModel;

                                    // Only a new template takes its name from the text box. An
                                    // existing template keeps the name it was opened with, because
                                    // the text box is disabled for it. A new name must be
                                    // non-empty and must pass Validate before it is copied into
                                    // the view model. Either failure puts focus back in the name
                                    // box and returns false without saving.
                                    if (columnmapping.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "Column Mapping", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex, mappingname.Text.Trim()))
                                        {

                                            columnmapping.Templatename = mappingname.Text.Trim();

                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }
                                    }
                                    // Writes the column mapping through its view model once the
                                    // name has been settled. This is the same order the other
                                    // cases follow: confirm, name new templates, then save.
                                    columnmapping.SaveColumnmapping();
                                }
                            }
                            break;

                        case 1:
                            if (_usermapping._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "User Mapping", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    UserMappingViewModel usermappingViewModel = _usermapping.DataContext as UserMappingViewModel;

                                    if (usermappingViewModel.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "User Mapping", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex, mappingname.Text.Trim()))
                                        {
                                            usermappingViewModel.Templatename = mappingname.Text.Trim();
                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }
                                    }


                                    // The user mapping save takes the parent's cloud flag. The
                                    // other editors read their cloud flag from the view model,
                                    // which received it when the editor was opened.
                                    usermappingViewModel.Saveusermapping(MyParent.IsO365TemplateSelected);
                                }
                            }
                            break;
                        case 2:
                            if (_domainmapping._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "Domain Mapping", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    DomainMappingViewModel domainmappingViewModel = _domainmapping.DataContext as DomainMappingViewModel;

                                    if (domainmappingViewModel.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "Domain Mapping", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex, mappingname.Text.Trim()))
                                        {
                                            domainmappingViewModel.Templatename = mappingname.Text.Trim();

                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }

                                    }
                                    // Saves the domain mapping under the name set above for new
                                    // templates, or under its loaded name otherwise.
                                    domainmappingViewModel.SaveDomainmapping();
                                }
                            }
                            break;
                        case 3:
                            if (_permissionmapping._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "Permission Mapping", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    PermissionMappingViewModel permissionmappingViewModel = _permissionmapping.DataContext as PermissionMappingViewModel;

                                    if (permissionmappingViewModel.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "Permission Mapping", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex, mappingname.Text.Trim()))
                                        {
                                            permissionmappingViewModel.Templatename = mappingname.Text.Trim();
                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }
                                    }
                                    // Saves the permission mapping. Validate for this case used
                                    // index 3, which maps to the permission mapping folder in the
                                    // non-NTFSAdvance layout.
                                    permissionmappingViewModel.SavePermissionmapping();
                                }
                            }
                            break;
                        case 4:
                            if (_renamingView._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "Renaming Rules", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    RenamingRulesViewModel renamingrulesViewModel = _renamingView.DataContext as RenamingRulesViewModel;
                                    if (renamingrulesViewModel.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "Renaming Rules", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex, mappingname.Text.Trim()))
                                        {
                                            // Renaming rules carry their name in m_Profilename,
                                            // not in Templatename. When the template was opened,
                                            // the same field was first set from the item's
                                            // Mappingpath.
                                            renamingrulesViewModel.m_Profilename = mappingname.Text.Trim();
                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }
                                    }
                                    renamingrulesViewModel.SaveRenamingRulesTemplate();
                                }
                            }
                            break;
                        case 5:
                            if (_siteListTemplateView._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "SiteList Templates", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    SiteListTemplateViewModel siteListTemplateViewModel = _siteListTemplateView.DataContext as SiteListTemplateViewModel;

                                    if (siteListTemplateViewModel.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "SiteList Templates", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex - 1, mappingname.Text.Trim()))
                                        {
                                            siteListTemplateViewModel.Templatename = mappingname.Text.Trim();

                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }
                                    }
                                    siteListTemplateViewModel.SaveSiteListTemplates();
                                }
                            }
                            break;
                        case 6:
                            if (_UniqueColumnView._isTemplateUpdated || _isNewTemplate)
                            {
                                if (MessageBoxResult.Yes == MessageBox.Show(_checkMessage, "Unique Column", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No))
                                {
                                    UniqueColumnValuesViewModel uniqueColumnValuesViewModel = _UniqueColumnView.DataContext as UniqueColumnValuesViewModel;

                                    if (uniqueColumnValuesViewModel.IsNew)
                                    {
                                        if (string.IsNullOrEmpty(mappingname.Text.Trim()))
                                        {
                                            MessageBox.Show(Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME, "Unique Column", MessageBoxButton.OK);
                                            mappingname.Focus();
                                            return false;
                                        }
                                        else if (Validate(CurentIndex - 1, mappingname.Text.Trim()))
                                        {
                                            uniqueColumnValuesViewModel.Templatename = mappingname.Text.Trim();

                                        }
                                        else
                                        {
                                            mappingname.Focus();
                                            return false;
                                        }
                                    }
                                    // Saves the unique column template. Validate did not check a
                                    // file path for this kind; the clash check was the store
                                    // lookup.
                                    uniqueColumnValuesViewModel.SaveReferenceTemplate();
                                }
                            }
                            break;


                        default:
                            break;
                    }
                    // Cleared after every switch run, including when the user declined the save,
                    // so the next editor starts without the new-template flag.
                    _isNewTemplate = false;
                }
                else
                {
                    // A reserved name typed into the enabled box is refused. When the box is
                    // disabled, an existing reserved template is being viewed, so nothing is saved
                    // and the page is simply reset below.
                    if (mappingname.IsEnabled)
                    {
                        MessageBox.Show("Please enter a different name.", "Dockit Configurator", MessageBoxButton.OK, MessageBoxImage.Exclamation);
                        return false;
                    }
                }
                // InvalidateUI runs before LoadNavigations so that the list view is showing when
                // the parent reloads the navigation for its currently selected menu index.
                if (MyParent != null)
                {
                    InvalidateUI();


                    MyParent.LoadNavigations(MyParent.TemplateType, MyParent.LbxMenu.SelectedIndex);


                }
                // Clears the name and hides the name panel on every path that completes without an
                // exception. bdrPjtConfiguration_MouseLeftButtonUp fills the name again when the
                // next editor is opened.
                mappingname.Text = "";
                templatePanel.Visibility = Visibility.Collapsed;
            }
            catch (Exception ex)
            {
                // Logs the message together with the stack trace. Returning false leaves the
                // editor on screen, because the reset steps above were never reached.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Constants.message, "ItemPage.SaveTemplate", new[] { ex.Message, ex.StackTrace });
                return false;
            }
            return true;
        }
        /// <summary>
        /// Deletes the named template of the kind given by menuIndex, after asking the user.
        /// menuIndex is the raw LbxMenu index and is not shifted the way CurentIndex is. Example:
        /// in non-NTFSAdvance, raw index 4 deletes list template options and raw index 5 deletes a
        /// unique column profile. An index of -1 or any other unlisted value reaches default and
        /// deletes nothing.
        /// </summary>
        private void DeleteTemplate(string templateName, int menuIndex)
        {
            try
            {
                if (MyParent.TemplateType == TemplateType.NTFSAdvance)
                {


                    // In NTFSAdvance, DefaultMapping and empty names return silently, with no
                    // prompt. The comparison ignores case but, unlike SaveTemplate, does not trim.
                    if (!string.Equals(Pelvera.Dockit.Utilities.Constants.DefaultMapping, templateName, StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(templateName))
                    {
                        // The prompt defaults to No, so pressing Enter leaves the template in
                        // place.
                        if (MessageBox.Show("Are you sure you want to delete the mapping name '" + templateName + "' ?" + Environment.NewLine + Environment.NewLine + "Deleting the mapping name will also remove the mapping name from the planner tasks which are already configured with this mapping", "Dockit Configurator", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) == MessageBoxResult.Yes)
                        {
                            try
                            {
                                switch (menuIndex)
                                {
                                    case 0:
                                        // Column mappings are deleted in two steps on one settings
                                        // instance: DeleteFunction first, then DeleteTemplate with
                                        // the tab's cloud flag.
                                        _columnMappingSettings = Pelvera.DMS.Controls.MappingSettings.CreateInstance(templateName, IsO365TabSelected);
                                        _columnMappingSettings.DeleteFunction(templateName);
                                        _columnMappingSettings.DeleteTemplate(templateName, IsO365TabSelected);
                                        break;

                                    case 1:
                                        // Cases 1 to 3 share one settings class and select the
                                        // kind with two boolean flags: (true, false), (false,
                                        // true) and (false, false). The same flags go to both
                                        // CreateInstance and DeleteTemplate.
                                        _permissionsMappingSettings = Pelvera.DMS.Controls.PermissionsMappingSettings.CreateInstance(templateName, true, false, IsO365TabSelected);
                                        _permissionsMappingSettings.DeleteTemplate(templateName, true, false, IsO365TabSelected);
                                        break;

                                    case 2:
                                        _permissionsMappingSettings = Pelvera.DMS.Controls.PermissionsMappingSettings.CreateInstance(templateName, false, true, IsO365TabSelected);
                                        _permissionsMappingSettings.DeleteTemplate(templateName, false, true, IsO365TabSelected);
                                        break;

                                    case 3:
                                        _permissionsMappingSettings = Pelvera.DMS.Controls.PermissionsMappingSettings.CreateInstance(templateName, false, false, IsO365TabSelected);
                                        _permissionsMappingSettings.DeleteTemplate(templateName, false, false, IsO365TabSelected);
                                        break;

                                    case 4:
                                        // The character mapping store is rebuilt for the selected
                                        // tab. Names equal to DefaultMapping or UnMapped are
                                        // skipped, and the store is saved only when Delete reports
                                        // that it removed something.
                                        m_CharacterMapping = new Pelvera.DMS.CharacterMapping(IsO365TabSelected);
                                        if (!string.Equals(templateName, Pelvera.Dockit.Utilities.Constants.DefaultMapping, StringComparison.InvariantCultureIgnoreCase) && !string.Equals(templateName, Pelvera.Dockit.Utilities.Constants.UnMapped, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (m_CharacterMapping.Delete(templateName))
                                            {
                                                m_CharacterMapping.Save(IsO365TabSelected);
                                            }
                                        }
                                        break;

                                    default:
                                        break;
                                }
                            }
                            catch (Exception)
                            {

                                // A failure in any NTFSAdvance deletion is shown to the user
                                // without being logged, and the method returns.
                                MessageBox.Show("Unable to delete the mapping name - '" + templateName + "' ");
                                return;
                            }
                        }

                    }
                }
                else
                {
                    try
                    {

                        // In other template types, a name equal to the DEFAULT constant, compared
                        // without case, is refused with a warning before any prompt.
                        if (string.Equals(templateName, Pelvera.XPlica.Constants.DEFAULT, StringComparison.InvariantCultureIgnoreCase))
                        {
                            MessageBox.Show(Pelvera.XPlica.Constants._UNABLETODELETETHINGDEFAULT + templateName + Pelvera.XPlica.Constants._THINGDEFAULTMAPPINGBYDEFAULT, Pelvera.XPlica.Constants._MAPPINGSETTINGS, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                            return;
                        }
                        // This prompt also defaults to No. Only a Yes reaches the deletion switch.
                        if (MessageBox.Show("Are you sure you want to delete the template name '" + templateName + "'?" + Environment.NewLine + Environment.NewLine + "Deleting the template name will also remove the template name from the sync id configuration tasks which are already configured with this template", "Dockit Configurator", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) == MessageBoxResult.Yes)
                        {
                            switch (menuIndex)
                            {
                                case 0:
                                    _xplicamapping = Pelvera.XPlica.MappingSettings.CreateInstance(templateName, IsO365TabSelected);

                                    _xplicamapping.DeleteTemplate(templateName, IsO365TabSelected);
                                    break;

                                case 1:
                                    // Cases 1 to 3 use one user mapping settings class with three
                                    // flags, and exactly one flag is true in each case. The flags
                                    // are passed the same way to CreateInstance and
                                    // DeleteTemplate.
                                    _usermappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, true, false, false, IsO365TabSelected);
                                    _usermappingSettings.DeleteTemplate(templateName, true, false, false, IsO365TabSelected);
                                    break;

                                case 2:
                                    _usermappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, false, true, false, IsO365TabSelected);
                                    _usermappingSettings.DeleteTemplate(templateName, false, true, false, IsO365TabSelected);
                                    break;


                                case 3:
                                    _usermappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, false, false, true, IsO365TabSelected);
                                    _usermappingSettings.DeleteTemplate(templateName, false, false, true, IsO365TabSelected);
                                    break;

                                // Unique column profiles are removed from the store and the whole
                                // store is saved. Deleting and saving both use the tab's cloud
                                // flag.
                                case 5:
                                    _uniqueColumnmapping = new Pelvera.XPlica.DefaultReferenceMapping(IsO365TabSelected);
                                    _uniqueColumnmapping.Delete(templateName);
                                    _uniqueColumnmapping.Save(IsO365TabSelected);
                                    break;

                                case 4:
                                    // List template options are deleted through an instance
                                    // created for the template name and the tab's cloud flag.
                                    _listCreationTemplateOptionManager = Pelvera.XPlica.ListTemplateOptionsManager.CreateInstance(templateName, IsO365TabSelected);
                                    _listCreationTemplateOptionManager.DeleteTemplate(templateName, IsO365TabSelected);
                                    break;

                                default:
                                    break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {

                        // Failures in the non-NTFSAdvance deletions are both logged and shown to
                        // the user.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            Pelvera.XPlica.Constants.message, Pelvera.XPlica.Constants._MAPPINGMANAGERSETTINGS, new[] { Pelvera.XPlica.Constants._CONTROLSMAPPINGSETTINGS, ex.Message });
                        MessageBox.Show("Unable to delete the template name - '" + templateName + "' ");
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                // The outer catch covers exceptions outside the inner blocks, such as reading
                // MyParent.TemplateType. These are only logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Constants.message, "ItemPage.DeleteTemplate", ex.Message);
            }
        }

        /// <summary>
        /// Index of the editor opened last. bdrPjtConfiguration_MouseLeftButtonUp stores the
        /// shifted menu index here, while Button_Click stores the raw index or 0. SaveTemplate and
        /// the copy completion callback read it.
        /// </summary>
        public int CurentIndex { get; set; }

        #endregion
        /// <summary>
        /// Returns the page to its home state: the tab lists are visible, and the back button,
        /// search box, editor area and name panel are collapsed.
        /// </summary>
        public void InvalidateUI()
        {
            BackButton.Visibility = Visibility.Collapsed;
            tabHome.Visibility = Visibility.Visible;
            MappingContents.Visibility = Visibility.Collapsed;
            SearchTextBox.Visibility = Visibility.Collapsed;
            templatePanel.Visibility = Visibility.Collapsed;

        }
        /// <summary>
        /// Opens the editor for the selected menu entry, filled from the selected template. The
        /// on-premises list is used when it has a selection, and the cloud list otherwise. Nothing
        /// happens when no menu item is selected. Any exception is logged, leaving the editor area
        /// shown and cleared.
        /// </summary>
        private void bdrPjtConfiguration_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                if (this.MyParent.LbxMenu.SelectedItem != null)
                {
                    MappingContents.IsEnabled = true;
                    SearchTextBox.Visibility = Visibility.Collapsed;

                    BackButton.Visibility = Visibility.Visible;
                    tabHome.Visibility = Visibility.Collapsed;
                    MappingContents.Visibility = Visibility.Visible;
                    // Removes the previous editor so that only the newly created view is hosted in
                    // MappingContents.
                    MappingContents.Children.Clear();
                    int menuselectedindex;


                    if (this.MyParent.TemplateType == TemplateType.NTFSAdvance)
                    {
                        menuselectedindex = this.MyParent.LbxMenu.SelectedIndex;
                    }
                    else
                    {
                        menuselectedindex = this.MyParent.LbxMenu.SelectedIndex;
                        // Non-NTFSAdvance menus have no renaming rules entry, so indexes 4 and up
                        // are shifted by one to line up with this switch. Example: selected index
                        // 4 becomes 5 (SiteList templates), and 5 becomes 6 (unique columns). Case
                        // 4 is therefore reached only from NTFSAdvance.
                        if (menuselectedindex >= 4)
                        {
                            menuselectedindex = menuselectedindex + 1;
                        }
                    }
                    CurentIndex = menuselectedindex;
                    // The name panel is shown before the switch, so it is visible even when the
                    // index matches no case.
                    templatePanel.Visibility = Visibility.Visible;
                    switch (menuselectedindex)
                    {
                        case 0: // Column Mapping
                            // The on-premises list takes priority when it has a selection. The
                            // else branch reads O365LstBox.SelectedItem directly, so if neither
                            // list has a selection, the null item throws and the catch logs it.
                            if (LstBox.SelectedItem != null)
                            {
                                // The local variable has the same name as the field. The field is
                                // updated only by the this._filecolumnmapping assignment below,
                                // which is what SaveTemplate reads.
                                ColumnMappingView _filecolumnmapping = new ColumnMappingView();
                                ColumnMappingViewModel columnmappingViewModel = new ColumnMappingViewModel();

                                // The NewMapping entry stands for creating a template. For any
                                // other item the stored name is shown and the box is locked, so
                                // SaveTemplate keeps that name.
                                columnmappingViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!columnmappingViewModel.IsNew)
                                {


                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;

                                }
                                else
                                {


                                    // Choosing the new entry from the on-premises list sets the
                                    // parent's cloud flag to false. The matching O365 branch sets
                                    // it to true. Existing items leave the parent's flag as it
                                    // was, and the view model copies whatever value it holds.
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                columnmappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                columnmappingViewModel.TemplateType = MyParent.TemplateType;


                                columnmappingViewModel.ColumnMappingPath = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;
                                // Loads column information for the mapping file. This runs only
                                // after ColumnMappingPath, TemplateType and IsO365Template have
                                // been set.
                                columnmappingViewModel.CheckAvailabiltyMetadataFileColumns(true, true, MyParent.IsO365TemplateSelected);
                                _filecolumnmapping.DataContext = columnmappingViewModel;
                                this._filecolumnmapping = _filecolumnmapping;
                                MappingContents.Children.Add(_filecolumnmapping);


                                // The column list is read-only for DefaultMapping and UnMapped.
                                // This is an exact, case-sensitive comparison, unlike the
                                // case-insensitive one in SaveTemplate.
                                if (mappingname.Text == Pelvera.Dockit.Utilities.Constants.DefaultMapping || mappingname.Text == Pelvera.Dockit.Utilities.Constants.UnMapped)
                                {
                                    _filecolumnmapping.lstbxColumnMapping.IsEnabled = false;
                                }
                                else
                                {
                                    _filecolumnmapping.lstbxColumnMapping.IsEnabled = true;
                                }

                            }
                            else
                            {
                                //o365
                                ColumnMappingView _filecolumnmapping = new ColumnMappingView();
                                ColumnMappingViewModel columnmappingViewModel = new ColumnMappingViewModel();

                                // The cloud branch repeats the on-premises steps using O365LstBox
                                // and marks new templates as cloud ones.
                                columnmappingViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!columnmappingViewModel.IsNew)
                                {


                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;

                                }
                                else
                                {


                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                columnmappingViewModel.TemplateType = MyParent.TemplateType;

                                columnmappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;

                                columnmappingViewModel.ColumnMappingPath = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;
                                columnmappingViewModel.CheckAvailabiltyMetadataFileColumns(true, true, MyParent.IsO365TemplateSelected);
                                _filecolumnmapping.DataContext = columnmappingViewModel;
                                this._filecolumnmapping = _filecolumnmapping;
                                MappingContents.Children.Add(_filecolumnmapping);
                                if (mappingname.Text == Pelvera.Dockit.Utilities.Constants.DefaultMapping || mappingname.Text == Pelvera.Dockit.Utilities.Constants.UnMapped)
                                {
                                    _filecolumnmapping.lstbxColumnMapping.IsEnabled = false;
                                }
                                else
                                {
                                    _filecolumnmapping.lstbxColumnMapping.IsEnabled = true;
                                }

                            }
                            break;
                        case 1: // User Mapping
                            if (LstBox.SelectedItem != null)
                            {
                                UserMappingView _usermapping = new UserMappingView();
                                UserMappingViewModel usermappingViewModel = new UserMappingViewModel();

                                usermappingViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!usermappingViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;

                                }
                                else
                                {


                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                usermappingViewModel.TemplateType = MyParent.TemplateType;


                                usermappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;

                                // User mappings take the item's Mappingpath as their file and are
                                // loaded before the view is bound.
                                usermappingViewModel.UserMappingFile = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;
                                usermappingViewModel.Load();
                                _usermapping.DataContext = usermappingViewModel;
                                this._usermapping = _usermapping;
                                MappingContents.Children.Add(_usermapping);
                            }
                            else
                            {
                                UserMappingView _usermapping = new UserMappingView();
                                UserMappingViewModel usermappingViewModel = new UserMappingViewModel();

                                usermappingViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!usermappingViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;

                                }
                                else
                                {


                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                usermappingViewModel.TemplateType = MyParent.TemplateType;
                                usermappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;

                                usermappingViewModel.UserMappingFile = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;
                                usermappingViewModel.Load();

                                _usermapping.DataContext = usermappingViewModel;
                                this._usermapping = _usermapping;
                                MappingContents.Children.Add(_usermapping);

                            }
                            break;

                        case 2: // Domain Mapping
                            if (LstBox.SelectedItem != null)
                            {
                                DomainMappingView _domainmapping = new DomainMappingView();
                                DomainMappingViewModel domainmappingViewModel = new DomainMappingViewModel();

                                domainmappingViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!domainmappingViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {

                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                domainmappingViewModel.TemplateType = MyParent.TemplateType;
                                domainmappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                domainmappingViewModel.DomainMappingFile = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;

                                // Domains are enumerated only when the view model has no domain
                                // items yet, so items already present are not cleared.
                                if (domainmappingViewModel.DomainMappingItems.Count == 0)
                                {
                                    domainmappingViewModel.ClearAndEnumurateDomains();
                                }
                                _domainmapping.DataContext = domainmappingViewModel;
                                this._domainmapping = _domainmapping;
                                MappingContents.Children.Add(_domainmapping);
                            }
                            else
                            {
                                DomainMappingView _domainmapping = new DomainMappingView();
                                DomainMappingViewModel domainmappingViewModel = new DomainMappingViewModel();

                                domainmappingViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!domainmappingViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {

                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                domainmappingViewModel.TemplateType = MyParent.TemplateType;

                                domainmappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                domainmappingViewModel.DomainMappingFile = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;

                                if (domainmappingViewModel.DomainMappingItems.Count == 0)
                                {
                                    domainmappingViewModel.ClearAndEnumurateDomains();
                                }
                                _domainmapping.DataContext = domainmappingViewModel;
                                this._domainmapping = _domainmapping;
                                MappingContents.Children.Add(_domainmapping);
                            }
                            break;
                        case 3: // Permission Mapping
                            if (LstBox.SelectedItem != null)
                            {
                                PermissionMappingView _permissionmapping = new PermissionMappingView();
                                PermissionMappingViewModel permissionmappingViewModel = new PermissionMappingViewModel();

                                permissionmappingViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!permissionmappingViewModel.IsNew)
                                {

                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {

                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                permissionmappingViewModel.TemplateType = MyParent.TemplateType;

                                permissionmappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                permissionmappingViewModel.PermissionMappigFile = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;

                                // Unlike the other editors, the permission view is bound before
                                // Load runs.
                                _permissionmapping.DataContext = permissionmappingViewModel;
                                permissionmappingViewModel.Load();
                                this._permissionmapping = _permissionmapping;
                                MappingContents.Children.Add(_permissionmapping);
                                // The permission list is locked only for SharePoint templates
                                // named DefaultMapping. Other template types can edit a template
                                // of that name.
                                if (MyParent.TemplateType == TemplateType.SharePoint && mappingname.Text == Pelvera.Dockit.Utilities.Constants.DefaultMapping)
                                {
                                    _permissionmapping.PermissionMappingListView.IsEnabled = false;
                                }
                                else
                                {
                                    _permissionmapping.PermissionMappingListView.IsEnabled = true;
                                }

                            }
                            else
                            {

                                PermissionMappingView _permissionmapping = new PermissionMappingView();
                                PermissionMappingViewModel permissionmappingViewModel = new PermissionMappingViewModel();

                                permissionmappingViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!permissionmappingViewModel.IsNew)
                                {

                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {

                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                permissionmappingViewModel.TemplateType = MyParent.TemplateType;

                                permissionmappingViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                permissionmappingViewModel.PermissionMappigFile = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;

                                _permissionmapping.DataContext = permissionmappingViewModel;
                                permissionmappingViewModel.Load();
                                this._permissionmapping = _permissionmapping;
                                MappingContents.Children.Add(_permissionmapping);
                                if (MyParent.TemplateType == TemplateType.SharePoint && mappingname.Text == Pelvera.Dockit.Utilities.Constants.DefaultMapping)
                                {
                                    _permissionmapping.PermissionMappingListView.IsEnabled = false;
                                }
                                else
                                {
                                    _permissionmapping.PermissionMappingListView.IsEnabled = true;
                                }
                            }
                            break;
                        case 4: // Renaming Rules
                            if (LstBox.SelectedItem != null)
                            {
                                RenamingRulesView _renamingView = new RenamingRulesView();
                                RenamingRulesViewModel renamingrulesViewModel = new RenamingRulesViewModel();
                                renamingrulesViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!renamingrulesViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                // m_Profilename is first set from the item's Mappingpath. For new
                                // templates, SaveTemplate later replaces it with the typed name.
                                renamingrulesViewModel.m_Profilename = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;
                                renamingrulesViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                renamingrulesViewModel.Load();
                                _renamingView.DataContext = renamingrulesViewModel;
                                this._renamingView = _renamingView;
                                MappingContents.Children.Add(_renamingView);



                                // The rule list is locked when the name equals
                                // UnmappedWindowsUser.
                                if (mappingname.Text == Pelvera.Dockit.Utilities.Constants.UnmappedWindowsUser || mappingname.Text == Pelvera.Dockit.Utilities.Constants.UnmappedWindowsUser)
                                {
                                    _renamingView.lstbxColumnMapping.IsEnabled = false;
                                }
                                else
                                {
                                    _renamingView.lstbxColumnMapping.IsEnabled = true;
                                }
                            }
                            else
                            {
                                RenamingRulesView _renamingView = new RenamingRulesView();
                                RenamingRulesViewModel renamingrulesViewModel = new RenamingRulesViewModel();
                                renamingrulesViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!renamingrulesViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                renamingrulesViewModel.m_Profilename = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;
                                renamingrulesViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                renamingrulesViewModel.Load();
                                _renamingView.DataContext = renamingrulesViewModel;
                                this._renamingView = _renamingView;
                                MappingContents.Children.Add(_renamingView);



                                if (mappingname.Text == Pelvera.Dockit.Utilities.Constants.UnmappedWindowsUser || mappingname.Text == Pelvera.Dockit.Utilities.Constants.UnmappedWindowsUser)
                                {
                                    _renamingView.lstbxColumnMapping.IsEnabled = false;
                                }
                                else
                                {
                                    _renamingView.lstbxColumnMapping.IsEnabled = true;
                                }
                            }
                            break;
                        case 5: // SiteList Templates
                            if (LstBox.SelectedItem != null)
                            {
                                SiteListTemplateView _siteListTemplateView = new SiteListTemplateView();
                                SiteListTemplateViewModel siteListTemplateViewModel = new SiteListTemplateViewModel();

                                siteListTemplateViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!siteListTemplateViewModel.IsNew)
                                {

                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                // SiteList templates take the item's Mappingpath as their file,
                                // and it is set before Load.
                                siteListTemplateViewModel.SiteListTemplateFile = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;
                                siteListTemplateViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                siteListTemplateViewModel.Load();

                                _siteListTemplateView.DataContext = siteListTemplateViewModel;
                                this._siteListTemplateView = _siteListTemplateView;
                                MappingContents.Children.Add(_siteListTemplateView);

                            }
                            else
                            {
                                SiteListTemplateView _siteListTemplateView = new SiteListTemplateView();
                                SiteListTemplateViewModel siteListTemplateViewModel = new SiteListTemplateViewModel();

                                siteListTemplateViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!siteListTemplateViewModel.IsNew)
                                {

                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }

                                siteListTemplateViewModel.SiteListTemplateFile = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;
                                siteListTemplateViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                siteListTemplateViewModel.Load();

                                _siteListTemplateView.DataContext = siteListTemplateViewModel;
                                this._siteListTemplateView = _siteListTemplateView;
                                MappingContents.Children.Add(_siteListTemplateView);
                            }
                            break;

                        case 6: // Unique Column Mapping





                            if (LstBox.SelectedItem != null)
                            {
                                UniquecolumnvaluesView _UniqueColumnView = new UniquecolumnvaluesView();
                                UniqueColumnValuesViewModel uniqueColumnValuesViewModel = new UniqueColumnValuesViewModel();

                                uniqueColumnValuesViewModel.IsNew = (((MappingModel)(LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!uniqueColumnValuesViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = false;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                uniqueColumnValuesViewModel.UniqueColumnFile = ((MappingModel)(LstBox.SelectedItem)).Mappingpath;
                                // Templatename is set from the item's name, so a new template
                                // starts with the NewMapping name. SaveTemplate then replaces it
                                // with the validated typed name.
                                uniqueColumnValuesViewModel.Templatename = ((MappingModel)(LstBox.SelectedItem)).SettingsName;

                                uniqueColumnValuesViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                uniqueColumnValuesViewModel.Load();


                                _UniqueColumnView.DataContext = uniqueColumnValuesViewModel;
                                this._UniqueColumnView = _UniqueColumnView;
                                MappingContents.Children.Add(_UniqueColumnView);

                                // The unique column list is locked for DefaultMapping templates.
                                if (mappingname.Text == Pelvera.Dockit.Utilities.Constants.DefaultMapping)
                                {
                                    _UniqueColumnView.UserMappingListView.IsEnabled = false;
                                }
                                else
                                {
                                    _UniqueColumnView.UserMappingListView.IsEnabled = true;
                                }
                            }
                            else
                            {
                                UniquecolumnvaluesView _UniqueColumnView = new UniquecolumnvaluesView();
                                UniqueColumnValuesViewModel uniqueColumnValuesViewModel = new UniqueColumnValuesViewModel();

                                uniqueColumnValuesViewModel.IsNew = (((MappingModel)(O365LstBox.SelectedItem)).SettingsName == Pelvera.Dockit.Utilities.Constants.NewMapping);
                                if (!uniqueColumnValuesViewModel.IsNew)
                                {
                                    mappingname.Text = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;
                                    mappingname.IsEnabled = false;
                                }
                                else
                                {
                                    _isNewTemplate = true;
                                    ((MappingPage)MyParent).IsO365TemplateSelected = true;
                                    mappingname.Text = "";
                                    mappingname.IsEnabled = true;
                                }
                                uniqueColumnValuesViewModel.UniqueColumnFile = ((MappingModel)(O365LstBox.SelectedItem)).Mappingpath;
                                uniqueColumnValuesViewModel.Templatename = ((MappingModel)(O365LstBox.SelectedItem)).SettingsName;

                                uniqueColumnValuesViewModel.IsO365Template = ((MappingPage)MyParent).IsO365TemplateSelected;
                                uniqueColumnValuesViewModel.Load();


                                _UniqueColumnView.DataContext = uniqueColumnValuesViewModel;
                                this._UniqueColumnView = _UniqueColumnView;
                                MappingContents.Children.Add(_UniqueColumnView);

                                if (mappingname.Text == Pelvera.Dockit.Utilities.Constants.DefaultMapping)
                                {
                                    _UniqueColumnView.UserMappingListView.IsEnabled = false;
                                }
                                else
                                {
                                    _UniqueColumnView.UserMappingListView.IsEnabled = true;
                                }
                            }
                            break;


                        default:
                            break;
                    }

                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Constants.message, "ItemPage.bdrPjtConfiguration_MouseLeftButtonUp", new[] { ex.Message, ex.StackTrace });
            }
        }

        /// <summary>
        /// Leaving the editor triggers a save. The result is not used: on failure SaveTemplate has
        /// already warned the user and left the editor open.
        /// </summary>
        private void BackButton_Click(object sender, RoutedEventArgs e)
        {

            SaveTemplate();
        }





        #region "Copy Template"
        private void TextBox_KeyUp_1(object sender, KeyEventArgs e)
        {

        }
        private void Button_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                // The clicked button sits in a list item's template, so its TemplatedParent is the
                // ListBoxItem and its Content is the MappingModel of that row.
                MappingModel item = (MappingModel)(((ListBoxItem)((Button)sender).TemplatedParent).Content);
                // Uses 0 when no menu item is selected. This is the index the navigation is
                // reloaded with afterwards.
                CurentIndex = MyParent.LbxMenu.SelectedIndex != -1 ? MyParent.LbxMenu.SelectedIndex : 0;
                // The raw, unshifted index is passed on. DeleteTemplate's cases follow that
                // numbering, and -1 matches no case there.
                DeleteTemplate(item.SettingsName, MyParent.LbxMenu.SelectedIndex);
                // Reloads the navigation even when the user declined the deletion or it failed, so
                // the lists show what the store now holds.
                MyParent.LoadNavigations(MyParent.TemplateType, CurentIndex);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Constants.message, "ItemPage.Button_Click", ex.Message);
            }

        }
        /// <summary>
        /// Opens the copy dialog overlay for the clicked row and hands the dialog's view model
        /// everything it needs: the source name, the raw menu index, the template type and the
        /// tab's cloud flag. The view model performs the copy itself and calls back through the two
        /// actions registered here.
        /// </summary>
        private void Copy_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                // The dialog's DataContext is expected to be a CopyTemplateViewModel. The target
                // name and error text are reset, so values left from a previous copy do not show.
                CopyTemplateViewModel copyTemp = CopyTemplateDilaog.DataContext as CopyTemplateViewModel;
                copyTemp.TemplateType = MyParent.TemplateType;
                MappingModel item = (MappingModel)(((ListBoxItem)((Button)sender).TemplatedParent).Content);
                ((DockitControls.ViewModel.CopyTemplateViewModel)CopyTemplateDilaog.DataContext).TargetTemplate = "";
                gridCopytemplate.Visibility = Visibility.Visible;
                copyTemp.Errorresult = string.Empty;
                copyTemp.TemplateName = item.SettingsName;
                copyTemp.MenuIndex = MyParent.LbxMenu.SelectedIndex;
                copyTemp.IsO365Template = IsO365TabSelected;
                // After a finished copy, the overlay is hidden and the navigation reloaded with
                // CurentIndex so that the new template appears in the lists.
                copyTemp.SetCompleteCopyAction(() =>
                {
                    gridCopytemplate.Visibility = Visibility.Collapsed;
                    MyParent.LoadNavigations(MyParent.TemplateType, CurentIndex);


                });
                // Closing without copying only hides the overlay. The lists are not reloaded.
                copyTemp.SetCloseAction(() =>
                {
                    gridCopytemplate.Visibility = Visibility.Collapsed;
                });

            }
            catch (Exception ex)
            {
                // If the setup fails, the overlay is hidden again so that it does not stay open
                // without working callbacks.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Constants.message, "ItemPage.Copy_Click", ex.Message);
                gridCopytemplate.Visibility = Visibility.Collapsed;
            }
        }

        #endregion

        /// <summary>
        /// SelectionChanged is a routed event, so a change in a nested selector can also reach this
        /// handler. The handler reads tabHome.SelectedIndex, not the event arguments, so the flag
        /// always follows the tab.
        /// </summary>
        private void tabHome_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The first tab holds on-premises templates. Any other index, including -1 when
            // nothing is selected, counts as the cloud tab.
            if (tabHome.SelectedIndex == 0)
            {
                this.IsO365TabSelected = false;
            }
            else
            {
                this.IsO365TabSelected = true;
            }
        }
    }
}
