/*
 * Lets the user edit the migration filter rules for one level of a task (web, list, folder or
 * item) and writes them back into a RulePair. The constructor stores the RulePair, the
 * TaskSettings and four level flags. Load then fills the field list from those flags, copies the
 * RulePair's saved rules into RulesList, and keeps references to the RulePair's rule settings and
 * rule list. Button and combo handlers edit RulesList and turn controls on and off. OKButton_Click
 * runs Validate and then Save, which clears the RulePair's list for the level and refills it from
 * RulesList through the references Load set, so Load must run before Save.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for MigrationFiltersPage.xaml
    /// </summary>
    public partial class MigrationFiltersPage : Page
    {
        #region Class Member Declarations

        /// <summary>
        /// LoadRules sets these to the RulePair's settings for the matching level. Save writes
        /// ApplyMigrationCondition and MigrateIfRuleSatisfied through these references, so the
        /// change lands on the RulePair itself.
        /// </summary>
        WebRuleSettings _webRuleSettings;
        ListRuleSettings _listRuleSettings;
        FolderRuleSettings _folderRuleSettings;
        ItemRuleSettings _itemRuleSettings;
        /// <summary>
        /// LoadRules points this at one of the RulePair's WebMetadataRules, ListMetadataRules,
        /// FolderMetadataRules or ItemMetadataRules lists. Save clears the RulePair's list and
        /// refills it through this reference. That works because Load passes _taskSettings into
        /// LoadRules, so both name the same list.
        /// </summary>
        List<MigrationRules> _metadataRules;

        private DateTime _endDate;
        private bool _isDate;
        private string dateString;
        /// <summary>
        /// Despite its name, this holds the RulePair being edited. _settings holds the TaskSettings
        /// whose FieldNameCollection supplies the user-defined fields.
        /// </summary>
        RulePair _taskSettings = null;
        TaskSettings _settings;
        /// <summary>
        /// Level flags. LoadFields gives web precedence over list and treats anything else as
        /// folder or item. LoadRules picks the first true flag in web, list, folder, item order for
        /// its initial references. Save processes every flag that is true.
        /// </summary>
        bool _isWebCondition;
        bool _isListCondition;
        bool _isFolderCondition;
        bool _isItemCondition;
        /// <summary>
        /// Names of the built-in fields added for folder or item levels. LoadFields fills it, and
        /// it stays empty for web and list levels.
        /// </summary>
        List<string> _defaultFields = null;
        #endregion

        #region Constructors

        /// <summary>
        /// Leaves all flags false and both settings null. Load on a page built this way ends in
        /// logged exceptions instead of loaded fields and rules.
        /// </summary>
        public MigrationFiltersPage()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Only stores the arguments; nothing is read until Load runs, so callers can set Title,
        /// BannerText and FooterText in between.
        /// </summary>
        public MigrationFiltersPage(TaskSettings taskSettings, RulePair settings, bool isListCondition, bool isFolderCondition, bool isItemCondition, bool isWebCondition)
        {
            InitializeComponent();

            _taskSettings = settings;
            _settings = taskSettings;
            _isListCondition = isListCondition;
            _isFolderCondition = isFolderCondition;
            _isItemCondition = isItemCondition;
            _isWebCondition = isWebCondition;
        }

        #endregion

        #region Properties
        string _title = string.Empty;
        /// <summary>
        /// Write-only, and it hides Page.Title. The value reaches the page only when Load copies it
        /// to base.Title; ValidateControls uses the stored value as its message box caption.
        /// </summary>
        public string Title
        {
            set
            {
                _title = value;
            }
        }

        string _bannerText = string.Empty;
        /// <summary>
        /// Write-only; the text reaches BannerLabel only when Load runs.
        /// </summary>
        public string BannerText
        {
            set
            {
                _bannerText = value;
            }
        }

        string _footerText = string.Empty;
        /// <summary>
        /// Write-only; the text reaches ImportLabel only when Load runs.
        /// </summary>
        public string FooterText
        {
            set
            {
                _footerText = value;
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Must run before any editing or Save. LoadFields fills Fieldcombo, and LoadRules sets the
        /// references Save writes through; both use the RulePair and TaskSettings given to the
        /// constructor.
        /// </summary>
        public void Load()
        {
            // ValidateControls uses the page title as its message box caption.
            base.Title = _title;
            // The banner and footer are copied only here, so setting those properties after Load
            // has no visible effect.
            BannerLabel.Text = _bannerText;
            ImportLabel.Text = _footerText;
            // Fields come from the level flags and, for folder or item levels, also from the
            // TaskSettings' FieldNameCollection.
            LoadFields(_taskSettings, _settings);
            LoadRules(_taskSettings);
        }
        /// <summary>
        /// Writes RulesList back into the RulePair for each level flag that is true. For each level
        /// it clears the RulePair's list, sets ApplyMigrationCondition from whether RulesList has
        /// any entry, sets MigrateIfRuleSatisfied from the Import radio button, then appends one
        /// MigrationRules per entry. Any exception is logged and the rest of Save is skipped.
        /// Examples are a null reference when Load has not run, or the bool cast of a null
        /// IsChecked.
        /// </summary>
        public void Save()
        {
            MigrationRules metadataRule = null;

            try
            {
                if (_isWebCondition)
                {
                    // Clearing first keeps repeated Saves from duplicating rules, because after
                    // LoadRules _metadataRules refers to this same list.
                    _taskSettings.WebMetadataRules.Clear();
                    // For example, two entries in RulesList give true. An empty RulesList gives
                    // false and also leaves the saved list empty.
                    _webRuleSettings.ApplyMigrationCondition = (RulesList.Items.Count > 0);
                    _webRuleSettings.MigrateIfRuleSatisfied = (bool)ImportRadioButton.IsChecked;

                    // At web and list levels only the display and internal rule text is kept;
                    // sub-rule details are not copied.
                    foreach (RuleInfo rule in RulesList.Items)
                    {
                        _metadataRules.Add(new MigrationRules(rule.DisplayRule, rule.InternalRule));
                    }
                }

                if (_isListCondition)
                {
                    _taskSettings.ListMetadataRules.Clear();
                    _listRuleSettings.ApplyMigrationCondition = (RulesList.Items.Count > 0);
                    _listRuleSettings.MigrateIfRuleSatisfied = (bool)ImportRadioButton.IsChecked;

                    foreach (RuleInfo rule in RulesList.Items)
                    {
                        _metadataRules.Add(new MigrationRules(rule.DisplayRule, rule.InternalRule));
                    }
                }

                if (_isFolderCondition)
                {
                    _taskSettings.FolderMetadataRules.Clear();
                    _folderRuleSettings.ApplyMigrationCondition = (RulesList.Items.Count > 0);
                    _folderRuleSettings.MigrateIfRuleSatisfied = (bool)ImportRadioButton.IsChecked;

                    foreach (RuleInfo rule in RulesList.Items)
                    {
                        // Folder and item rules also carry a MetadataSubRules copy of the entry's
                        // SubRuleInfo when it has one. That happens for entries loaded with
                        // sub-rules or built with the six-argument RuleInfo constructor.
                        metadataRule = new MigrationRules(rule.DisplayRule, rule.InternalRule);

                        if (rule.subRuleInfo != null)
                        {
                            metadataRule.SubRules = new MetadataSubRules(rule.subRuleInfo.DisplayName, rule.subRuleInfo.InternalName, rule.subRuleInfo.RuleOperator, rule.subRuleInfo.Value, rule.subRuleInfo.Type, rule.subRuleInfo.Relation);
                        }

                        _metadataRules.Add(metadataRule);
                    }
                }

                if (_isItemCondition)
                {
                    // Same steps as the folder block, writing to the item-level list and settings.
                    _taskSettings.ItemMetadataRules.Clear();
                    _itemRuleSettings.ApplyMigrationCondition = (RulesList.Items.Count > 0);
                    _itemRuleSettings.MigrateIfRuleSatisfied = (bool)ImportRadioButton.IsChecked;

                    foreach (RuleInfo rule in RulesList.Items)
                    {
                        metadataRule = new MigrationRules(rule.DisplayRule, rule.InternalRule);
                        if (rule.subRuleInfo != null)
                        {
                            metadataRule.SubRules = new MetadataSubRules(rule.subRuleInfo.DisplayName, rule.subRuleInfo.InternalName, rule.subRuleInfo.RuleOperator, rule.subRuleInfo.Value, rule.subRuleInfo.Type, rule.subRuleInfo.Relation);
                        }
                        _metadataRules.Add(metadataRule);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "Save", ex.Message);
            }

        }
        /// <summary>
        /// Enables or disables the bracket, delete and clear buttons together. It gets false when
        /// RulesList becomes empty and true when saved rules are loaded into it.
        /// </summary>
        private void InvalidateFilterOperators(bool enabled)
        {
            OpenBracketButton.IsEnabled = enabled;
            CloseBracketButton.IsEnabled = enabled;
            DeleteOpenBracketButton.IsEnabled = enabled;
            DeleteCloseBracketButton.IsEnabled = enabled;
            DeleteRuleButton.IsEnabled = enabled;
            ClearAllButton.IsEnabled = enabled;
        }
        /// <summary>
        /// Is Null and Is Not Null take no value, so all three value inputs are disabled for them
        /// and enabled for any other operator text, including an empty one.
        /// </summary>
        private void InvalidateValueText()
        {
            bool enabled = (OperatorCombo.Text != "Is Null" && OperatorCombo.Text != "Is Not Null");

            ValueText.IsEnabled = enabled;
            ValueDate.IsEnabled = enabled;
            ValueCombo.IsEnabled = enabled;
        }
        /// <summary>
        /// Rebuilds Fieldcombo from scratch. Web gets two built-in fields and list gets four. Any
        /// other level gets six common built-ins, then three folder fields or five item fields, so
        /// a folder level ends with 9 built-ins before its user fields. Every built-in uses
        /// category "Web" and its display name as internal name.
        /// </summary>
        private void LoadFields(RulePair settings, TaskSettings taskSettings)
        {
            Fieldcombo.Items.Clear();

            try
            {
                // Recreated on each call so names from an earlier load do not pile up.
                _defaultFields = new List<string>();

                if (_isWebCondition)
                {

                    Fieldcombo.Items.Add(new FieldInfo("Is Custom Site", "Web", "Is Custom Site", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Template", "Web", "Template", "Text", FieldComeFrom.SharePointSystemFields));
                }
                else if (_isListCondition)
                {
                    Fieldcombo.Items.Add(new FieldInfo("Content Type", "Web", "Content Type", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Content Type ID", "Web", "Content Type ID", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Document Template", "Web", "Document Template", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Template", "Web", "Template", "Text", FieldComeFrom.SharePointSystemFields));
                }
                else
                {
                    Fieldcombo.Items.Add(new FieldInfo("Item Path", "Web", "Item Path", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Item Path Last Section", "Web", "Item Path Last Section", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Path", "Web", "Path", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Content Type", "Web", "Content Type", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Content Type ID", "Web", "Content Type ID", "Text", FieldComeFrom.SharePointSystemFields));
                    Fieldcombo.Items.Add(new FieldInfo("Document Template", "Web", "Document Template", "Text", FieldComeFrom.SharePointSystemFields));

                    _defaultFields.Add("Item Path");
                    _defaultFields.Add("Item Path Last Section");
                    _defaultFields.Add("Path");
                    _defaultFields.Add("Content Type");
                    _defaultFields.Add("Content Type ID");
                    _defaultFields.Add("Document Template");

                    // The folder flag decides between folder and item fields. When neither the
                    // folder nor the item flag is set (and neither web nor list), the item fields
                    // are used.
                    if (_isFolderCondition)
                    {
                        Fieldcombo.Items.Add(new FieldInfo("File Area", "Web", "File Area", "Text", FieldComeFrom.SharePointSystemFields));
                        Fieldcombo.Items.Add(new FieldInfo("File Area Type", "Web", "File Area Type", "Text", FieldComeFrom.SharePointSystemFields));
                        Fieldcombo.Items.Add(new FieldInfo("Folder Size (Bytes)", "Web", "Folder Size (Bytes)", "Number", FieldComeFrom.SharePointSystemFields));

                        _defaultFields.Add("File Area");
                        _defaultFields.Add("File Area Type");
                        _defaultFields.Add("Folder Size (Bytes)");
                    }
                    else
                    {
                        Fieldcombo.Items.Add(new FieldInfo("File Name", "Web", "File Name", "Text", FieldComeFrom.SharePointSystemFields));
                        Fieldcombo.Items.Add(new FieldInfo("File Size (Bytes)", "Web", "File Size (Bytes)", "Number", FieldComeFrom.SharePointSystemFields));
                        Fieldcombo.Items.Add(new FieldInfo("Format", "Web", "Format", "Text", FieldComeFrom.SharePointSystemFields));
                        Fieldcombo.Items.Add(new FieldInfo("Format Description", "Web", "Format Description", "Text", FieldComeFrom.SharePointSystemFields));
                        Fieldcombo.Items.Add(new FieldInfo("Version", "Web", "Version", "Text", FieldComeFrom.SharePointSystemFields));

                        _defaultFields.Add("File Name");
                        _defaultFields.Add("File Size (Bytes)");
                        _defaultFields.Add("Format");
                        _defaultFields.Add("Format Description");
                        _defaultFields.Add("Version");

                    }
                }
                // Only folder and item levels get user-defined fields. Entries with an empty
                // display name are skipped, and the internal name is left empty.
                if (!_isListCondition && !_isWebCondition)
                {
                    foreach (FieldNameCollection dockitField in taskSettings.FieldNameCollection)
                    {
                        if (!string.IsNullOrEmpty(dockitField.DisplayName))
                        {
                            Fieldcombo.Items.Add(new FieldInfo(dockitField.DisplayName, "Web", "", dockitField.FieldType, FieldComeFrom.UserDefinedFields));
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "LoadFields", ex.Message);
            }
        }
        /// <summary>
        /// Fills OperatorCombo from four switches, and Contains excludes every other operator. For
        /// example, relational and like on a text field give &gt;, &gt;=, &lt;, &lt;=, =, &lt;&gt;,
        /// Starts With, Ends With, Like, Is Null, Is Not Null, with Changed appended when
        /// requested.
        /// </summary>
        private void LoadOperators(bool isLikeRequired, bool isRelationalOperatorsRequired, bool isContainsRequired, bool isChangedRequired)
        {
            OperatorCombo.Items.Clear();

            if (!(isContainsRequired))
            {
                if (isRelationalOperatorsRequired)
                {
                    OperatorCombo.Items.Add(">");
                    OperatorCombo.Items.Add(">=");
                    OperatorCombo.Items.Add("<");
                    OperatorCombo.Items.Add("<=");
                }
                OperatorCombo.Items.Add("=");
                OperatorCombo.Items.Add("<>");
                if (isLikeRequired)
                {
                    OperatorCombo.Items.Add("Starts With");
                    OperatorCombo.Items.Add("Ends With");
                    OperatorCombo.Items.Add("Like");
                }
                // Size fields get no null operators. The test reads Fieldcombo's current text, so
                // the field must be chosen before operators are loaded.
                if (Fieldcombo.Text != "File Size (Bytes)" && Fieldcombo.Text != "Folder Size (Bytes)" && Fieldcombo.Text != "Web Size (Bytes)")
                {
                    OperatorCombo.Items.Add("Is Null");
                    OperatorCombo.Items.Add("Is Not Null");
                }
                if (isChangedRequired)
                {
                    OperatorCombo.Items.Add("Changed");
                }
            }
            else
            {
                OperatorCombo.Items.Add("Contains");
            }
        }

        /// <summary>
        /// Points the rule-settings field and _metadataRules at the RulePair's data for the first
        /// true flag. For a basic filter nothing more happens. Otherwise each flagged level sets
        /// the Import radio buttons and replaces RulesList's contents with that level's saved
        /// rules, turning Or and the bracket buttons on or off by whether any exist.
        /// </summary>
        private void LoadRules(RulePair settings)
        {
            try
            {
                if (_isWebCondition)
                {
                    _webRuleSettings = settings.WebRuleSettings;
                    _metadataRules = settings.WebMetadataRules;
                }
                else if (_isListCondition)
                {
                    _listRuleSettings = settings.ListRuleSettings;
                    _metadataRules = settings.ListMetadataRules;
                }
                else if (_isFolderCondition)
                {
                    _folderRuleSettings = settings.FolderRuleSettings;
                    _metadataRules = settings.FolderMetadataRules;
                }
                else if (_isItemCondition)
                {
                    _itemRuleSettings = settings.ItemRuleSettings;
                    _metadataRules = settings.ItemMetadataRules;
                }

                // With IsBasicFilter set, RulesList and the radio buttons keep whatever state the
                // XAML gave them.
                if (!settings.IsBasicFilter)
                {
                    if (_isWebCondition)
                    {
                        _webRuleSettings = settings.WebRuleSettings;
                        _metadataRules = settings.WebMetadataRules;

                        // The radio buttons follow the saved MigrateIfRuleSatisfied only when
                        // rules exist; with none saved, Import is checked by default.
                        if (settings.WebMetadataRules.Count > 0)
                        {
                            ImportRadioButton.IsChecked = _webRuleSettings.MigrateIfRuleSatisfied;
                            DontImportRadioButton.IsChecked = !_webRuleSettings.MigrateIfRuleSatisfied;
                        }
                        else
                        {
                            ImportRadioButton.IsChecked = true;
                        }
                        // Cleared before refilling so a second Load does not show entries twice.
                        RulesList.Items.Clear();
                        // _taskSettings is the same RulePair that Load passed in as settings, so
                        // this reads the list just assigned to _metadataRules.
                        if (_taskSettings.WebMetadataRules.Count == 0)
                        {
                            OrToFilterButton.IsEnabled = false;
                            InvalidateFilterOperators(false);
                        }
                        else
                        {
                            int Count = 0;
                            foreach (MigrationRules rule in _taskSettings.WebMetadataRules)
                            {
                                // Saved rules with SubRules use the three-argument RuleInfo
                                // constructor, which copies them into a SubRuleInfo so Save can
                                // rebuild them at folder or item level.
                                if (rule.SubRules == null)
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule));
                                }
                                else
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules));
                                }

                                Count = Count + 1;
                            }
                            // The add button reads "And ->" while rules exist. BracketButtonAction
                            // and RemoveSelectedItem set it back to "Add is Migration Rule ->"
                            // when the list empties.
                            AndToFilterButton.Content = "And ->"; 
                            OrToFilterButton.IsEnabled = true;
                            InvalidateFilterOperators(true);
                        }
                    }
                    // These level blocks are separate ifs rather than else-ifs. If several flags
                    // are true, each block runs in turn, and the last one leaves its rules in
                    // RulesList and its list in _metadataRules.
                    if (_isListCondition)
                    {
                        _listRuleSettings = settings.ListRuleSettings;
                        _metadataRules = settings.ListMetadataRules;

                        if (settings.ListMetadataRules.Count > 0)
                        {
                            ImportRadioButton.IsChecked = _listRuleSettings.MigrateIfRuleSatisfied;
                            DontImportRadioButton.IsChecked = !_listRuleSettings.MigrateIfRuleSatisfied;
                        }
                        else
                        {
                            ImportRadioButton.IsChecked = true;
                        }
                        RulesList.Items.Clear();
                        if (_taskSettings.ListMetadataRules.Count == 0)
                        {
                            OrToFilterButton.IsEnabled = false;
                            InvalidateFilterOperators(false);
                        }
                        else
                        {
                            int Count = 0;
                            foreach (MigrationRules rule in _taskSettings.ListMetadataRules)
                            {
                                if (rule.SubRules == null)
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule));
                                }
                                else
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules));
                                }
                                Count = Count + 1;
                            }
                            AndToFilterButton.Content = "And ->"; 

                            OrToFilterButton.IsEnabled = true;
                            InvalidateFilterOperators(true);
                        }
                    }
                    // Same as the web block, using the folder-level settings and rules.
                    if (_isFolderCondition)
                    {
                        _folderRuleSettings = settings.FolderRuleSettings;
                        _metadataRules = settings.FolderMetadataRules;

                        if (settings.FolderMetadataRules.Count > 0)
                        {
                            ImportRadioButton.IsChecked = _folderRuleSettings.MigrateIfRuleSatisfied;
                            DontImportRadioButton.IsChecked = !_folderRuleSettings.MigrateIfRuleSatisfied;
                        }
                        else
                        {
                            ImportRadioButton.IsChecked = true;
                        }
                        RulesList.Items.Clear();
                        if (_taskSettings.FolderMetadataRules.Count == 0)
                        {
                            OrToFilterButton.IsEnabled = false;
                            InvalidateFilterOperators(false);
                        }
                        else
                        {
                            int Count = 0;
                            foreach (MigrationRules rule in _taskSettings.FolderMetadataRules)
                            {
                                if (rule.SubRules == null)
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule));
                                }
                                else
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules));
                                }

                                Count = Count + 1;

                            }
                            AndToFilterButton.Content = "And ->"; 
                            OrToFilterButton.IsEnabled = true;
                            InvalidateFilterOperators(true);
                        }
                    }
                    // Same as the web block, using the item-level settings and rules.
                    if (_isItemCondition)
                    {
                        _itemRuleSettings = settings.ItemRuleSettings;
                        _metadataRules = settings.ItemMetadataRules;

                        if (settings.ItemMetadataRules.Count > 0)
                        {
                            ImportRadioButton.IsChecked = _itemRuleSettings.MigrateIfRuleSatisfied;
                            DontImportRadioButton.IsChecked = !_itemRuleSettings.MigrateIfRuleSatisfied;
                        }
                        else
                        {
                            ImportRadioButton.IsChecked = true;
                        }

                        RulesList.Items.Clear();
                        if (_taskSettings.ItemMetadataRules.Count == 0)
                        {
                            OrToFilterButton.IsEnabled = false;
                            InvalidateFilterOperators(false);
                        }
                        else
                        {
                            int Count = 0;
                            foreach (MigrationRules rule in _taskSettings.ItemMetadataRules)
                            {
                                if (rule.SubRules == null)
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule));
                                }
                                else
                                {
                                    RulesList.Items.Add(new RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules));
                                }
                                Count = Count + 1;
                            }

                            AndToFilterButton.Content = "And ->"; 
                            OrToFilterButton.IsEnabled = true;
                            InvalidateFilterOperators(true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "LoadRules", ex.Message);
            }
        }
        private void FilterButtonAction(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Shared handler for six buttons, dispatched by comparing sender with each one. OK is
        /// enabled afterwards, since each action may have changed the rule list.
        /// </summary>
        private void BracketButtonAction(object sender, EventArgs e)
        {
            if (sender == OpenBracketButton)
            {
                AddLeftRightParan(true);
            }
            else if (sender == CloseBracketButton)
            {
                AddLeftRightParan(false);
            }
            else if (sender == DeleteOpenBracketButton)
            {
                RemoveLeftRightParan(true);
            }
            else if (sender == DeleteCloseBracketButton)
            {
                RemoveLeftRightParan(false);
            }
            else if (sender == DeleteRuleButton)
            {
                RemoveSelectedItem();
            }
            else if (sender == ClearAllButton)
            {
                // Only the list control is emptied; the RulePair keeps its rules until Save clears
                // and refills them.
                RulesList.Items.Clear();

                AndToFilterButton.Content = "Add is Migration Rule ->"; 
                OrToFilterButton.IsEnabled = false;
                InvalidateFilterOperators(false);
            }
            OKButton.IsEnabled = true;
        }
        /// <summary>
        /// The result is set in the finally block, so even when casting an entry to RuleInfo throws
        /// (and is logged), a comparison result is still returned.
        /// </summary>
        private bool ValidateCriteria()
        {
            int openBrackets = 0;
            int closeBrackets = 0;
            bool valid = false;

            try
            {
                foreach (var item in RulesList.Items)
                {
                    RuleInfo rule = (RuleInfo)item;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "ValidateCriteria", ex.Message);
            }
            finally
            {
                valid = (openBrackets == closeBrackets);
            }

            return valid;
        }
        /// <summary>
        /// Counts matches of keyword in source with repeated String.IndexOf, using its
        /// culture-sensitive comparison. Each search starts one character past the previous match,
        /// so overlapping matches count: "aaa" with "aa" gives 2. On an exception, such as a null
        /// source, it logs and returns 1.
        /// </summary>
        public int Occurence(string source, string keyword)
        {
            try
            {
                int totalGivenWordFoundInSourceString = 0, foundIndex = -1;

                // Worked example: source "a,b,a" and keyword "a" find 0, then 4, then -1. The
                // counter reaches 3, and the decrement after the loop gives 2.
                do
                {
                    foundIndex = source.IndexOf(keyword, foundIndex + 1);
                    totalGivenWordFoundInSourceString++;


                } while (foundIndex != -1);

                totalGivenWordFoundInSourceString--; // since foundindex ==-1 it will also increment count

                return totalGivenWordFoundInSourceString;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "Occurence", ex.Message);
            }
            return 1;

        }
        /// <summary>
        /// Returns true only when ValidateCriteria passes. Otherwise it warns the user and returns
        /// false, and it also returns false with a log entry on an exception. OKButton_Click uses
        /// the result to decide whether Save runs.
        /// </summary>
        public bool Validate()
        {
            bool valid = false;

            try
            {
                if (ValidateCriteria())
                {
                    valid = true;
                }
                else
                {
                    MessageBox.Show("Not a valid Migration Condition. Please check the added Migration Rule again.", "Import Migration Rule", MessageBoxButton.OK, MessageBoxImage.Warning);
                    valid = false;
                }
            }
            catch (Exception ex)
            {
                valid = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "ValidateDialog", ex.Message);

            }

            return valid;
        }
        /// <summary>
        /// Checks the field first, then the operator. It shows a message for the first one missing,
        /// captioned with _title, and stops; text that is only whitespace counts as missing.
        /// </summary>
        private void ValidateControls()
        {
            FieldInfo fieldInfo = null;

            try
            {
                string selectedIndexText = Fieldcombo.SelectedIndex.ToString();
                if (Fieldcombo.Text.Trim() == string.Empty)
                {
                    MessageBox.Show("Select a Field", _title, MessageBoxButton.OK, MessageBoxImage.Information);
                    return;
                }
                else if (OperatorCombo.Text.Trim() == string.Empty)
                {
                    MessageBox.Show("Select a Operator", _title, MessageBoxButton.OK, MessageBoxImage.Information);
                    return;
                }
                else
                {
                    if (fieldInfo != null)
                    {
                        if (fieldInfo.FieldType == "Number")
                        {
                            if (!(OperatorCombo.Text.Trim() == "Is Null" || OperatorCombo.Text.Trim() == "Is Not Null"))
                            {
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "ValidateControls", ex.Message);
            }
        }
        private void AddFilterwith(string strAndOr)
        {
        }
        private void AddLeftRightParan(bool operateLeftParan)
        {
            try
            {
                int selectedIndex = RulesList.SelectedIndex;

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "AddOpenRightParan", ex.Message);
            }
        }

        private void RemoveLeftRightParan(bool operateLeftParan)
        {
            try
            {
                int selectedIndex = RulesList.SelectedIndex;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "RemoveRightParan", ex.Message);
            }
        }

        /// <summary>
        /// Removes the selected entry, if any; a SelectedIndex of -1 means nothing is selected and
        /// only the empty-list check runs. When the list becomes empty, the buttons return to the
        /// same state as after Clear All.
        /// </summary>
        private void RemoveSelectedItem()
        {
            try
            {
                int selectedIndex = RulesList.SelectedIndex;
                if (selectedIndex != -1)
                {
                    RulesList.Items.RemoveAt(selectedIndex);
                }
                if (RulesList.Items.Count <= 0)
                {
                    AndToFilterButton.Content = "Add is Migration Rule ->"; 
                    OrToFilterButton.IsEnabled = false;
                    InvalidateFilterOperators(false);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationConditionsDialog", "RemoveSelectedItem", ex.Message);
            }
        }
        /// <summary>
        /// Keeps the value inputs' enabled state in step with the operator once the user commits a
        /// choice.
        /// </summary>
        private void OperatorCombo_SelectionChangeCommitted(object sender, EventArgs e)
        {
            InvalidateValueText();
        }
        /// <summary>
        /// Choosing a field enables OK and the And button. Or stays off until RulesList has at
        /// least one entry.
        /// </summary>
        private void FieldCombo_SelectionChangeCommitted(object sender, EventArgs e)
        {
            OKButton.IsEnabled = true;
            AndToFilterButton.IsEnabled = true;
            OrToFilterButton.IsEnabled = RulesList.Items.Count > 0;
        }
        /// <summary>
        /// Replaces the ValueCombo entries with list-type names, clearing first so entries from
        /// another field do not remain.
        /// </summary>
        private void LoadListType()
        {
            ValueCombo.Items.Clear();
            ValueCombo.Items.Add("Picture Library");
            ValueCombo.Items.Add("Announcements");
            ValueCombo.Items.Add("Calendar");
            ValueCombo.Items.Add("custom Document Library"); 
            ValueCombo.Items.Add("Custom List");
            ValueCombo.Items.Add("Discussion Forum");
            ValueCombo.Items.Add("Document Library with Folders");
            ValueCombo.Items.Add("Contacts");
            ValueCombo.Items.Add("Document Library");
            ValueCombo.Items.Add("Issues tac.");
            ValueCombo.Items.Add("Links tac.");
            ValueCombo.Items.Add("Generic List");
            ValueCombo.Items.Add("Custom Library");
            ValueCombo.Items.Add("Tasks tac.");
            ValueCombo.Items.Add("Wiki Page Library");
            ValueCombo.Items.Add("XML Form Library");
            ValueCombo.Items.Add("Document Libary");
            ValueCombo.Items.Add("Report Library");
            ValueCombo.Items.Add("Design Catalog");
            ValueCombo.Items.Add("Font Catalog");
            ValueCombo.Items.Add("Blog Lists");
            ValueCombo.Items.Add("Style Library");
            ValueCombo.Items.Add("User Information List");
            ValueCombo.Items.Add("Theme Gallery");
            ValueCombo.Items.Add("Default Picture Library");
            ValueCombo.Items.Add("Survey");
            ValueCombo.Items.Add("User Profile Library"); 
            ValueCombo.Items.Add("Image Style Gallery");
            ValueCombo.Items.Add("Video File Library");
            ValueCombo.Items.Add("Video File Library");
            ValueCombo.Items.Add("My Site Documents");
            ValueCombo.Items.Add("Master Page Gallery");
            ValueCombo.Items.Add("SharePoint Group");
        }
        /// <summary>
        /// Replaces the ValueCombo entries with base-type names, clearing first.
        /// </summary>
        private void LoadBaseType()
        {
            ValueCombo.Items.Clear();
            ValueCombo.Items.Add("Document Libary");
            ValueCombo.Items.Add("Discussion Board");
            ValueCombo.Items.Add("Generic List");
            ValueCombo.Items.Add("Survey");

        }
        /// <summary>
        /// Replaces the ValueCombo entries with several spellings of a true value, clearing first.
        /// </summary>
        private void LoadBooleanValues()
        {
            ValueCombo.Items.Clear();
            ValueCombo.Items.Add("true");
            ValueCombo.Items.Add("True");
            ValueCombo.Items.Add("TRUE");
            ValueCombo.Items.Add("1");
            ValueCombo.Items.Add("Yes");
            ValueCombo.Items.Add("YES");
        }
        /// <summary>
        /// For Changed, the value is picked from relative periods in ValueCombo, and the text and
        /// date inputs are hidden. For the List Type or Is Custom Site fields (matched trimmed and
        /// case-insensitive), the combo is shown with its first entry selected. For other fields,
        /// visibility is left as it was.
        /// </summary>
        private void OperatorCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (OperatorCombo.Text == "Changed")
                {
                    ValueCombo.Items.Clear();
                    ValueCombo.Items.Add("Today");
                    ValueCombo.Items.Add("Yesterday");
                    ValueCombo.Items.Add("This Week");
                    ValueCombo.Items.Add("This Month");
                    ValueCombo.Items.Add("This Quater");
                    ValueCombo.Items.Add("This Year");
                    ValueCombo.Items.Add("Last Week");
                    ValueCombo.Items.Add("Last Month");
                    ValueCombo.Items.Add("Last Quarter");
                    ValueCombo.Items.Add("Last Year");
                    ValueCombo.Visibility = Visibility.Visible;
                    ValueText.Visibility = Visibility.Collapsed;
                    ValueDate.Visibility = Visibility.Collapsed;

                }
                else
                {
                    if (string.Equals(Fieldcombo.Text.Trim(), "List Type", StringComparison.InvariantCultureIgnoreCase))
                    {
                        ValueCombo.Visibility = Visibility.Visible;
                        ValueDate.Visibility = Visibility.Collapsed;
                        ValueText.Visibility = Visibility.Collapsed;
                        ValueCombo.SelectedIndex = 0;
                    }
                    else if (string.Equals(Fieldcombo.Text.Trim(), "Is Custom Site", StringComparison.InvariantCultureIgnoreCase))
                    {
                        ValueCombo.Visibility = Visibility.Visible;
                        ValueDate.Visibility = Visibility.Collapsed;
                        ValueText.Visibility = Visibility.Collapsed;
                        ValueCombo.SelectedIndex = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationFiltersPage", "OperatorCombo_SelectedIndexChanged", ex.Message);
            }
        }
        private void CancelButton_Click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Save runs only after Validate passes, so a failed check leaves the RulePair unchanged.
        /// </summary>
        private void OKButton_Click(object sender, EventArgs e)
        {
            if (Validate())
                Save();
        }


        #region Events
        /// <summary>
        /// Load has to come first because RulesList is filled by LoadRules, and OK is enabled only
        /// if saved rules were loaded. And and Or start disabled until
        /// FieldCombo_SelectionChangeCommitted turns them on.
        /// </summary>
        private void MigrationConditionsDialog_Shown(object sender, EventArgs e)
        {
            Load();
            OKButton.IsEnabled = (RulesList.Items.Count > 0);
            AndToFilterButton.IsEnabled = false;
            OrToFilterButton.IsEnabled = false;
        }

        private void AddFieldsButton_Click(object sender, EventArgs e)
        {

        }
        #endregion Events
        #endregion

        /// <summary>
        /// Changing the import choice changes what Save writes to MigrateIfRuleSatisfied, so OK is
        /// enabled to allow saving it.
        /// </summary>
        private void ImportRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            OKButton.IsEnabled = true;
        }

        #region RuleInfo

        /// <summary>
        /// An entry in RulesList. ToString returns DisplayRule, so the list shows the display text.
        /// Save reads DisplayRule, InternalRule and subRuleInfo from each entry.
        /// </summary>
        class RuleInfo
        {
            public string DisplayRule;
            public string InternalRule;
            public string RuleOperator;
            public string FieldValue;
            public string FieldType;
            public string Relation;

            public SubRuleInfo subRuleInfo;

            public RuleInfo(string displayName, string internalName)
            {
                this.DisplayRule = displayName;
                this.InternalRule = internalName;
            }
            /// <summary>
            /// subRules must not be null, since its members are read directly. LoadRules calls this
            /// constructor only for rules whose SubRules is set.
            /// </summary>
            public RuleInfo(string displayName, string internalName, MetadataSubRules subRules)
            {
                this.DisplayRule = displayName;
                this.InternalRule = internalName;

                this.subRuleInfo = new SubRuleInfo(subRules.DisplayName, subRules.InternalName, subRules.Operator, subRules.Value, subRules.Type, subRules.Relation);
            }
            /// <summary>
            /// Stores the parts on the entry and also in a SubRuleInfo with the same values. At
            /// folder or item level, Save then writes them as a MetadataSubRules.
            /// </summary>
            public RuleInfo(string displayName, string internalName, string ruleOperator, string fieldValue, string fieldType, string relationalOperator)
            {
                this.DisplayRule = displayName;
                this.InternalRule = internalName;

                RuleOperator = ruleOperator;
                FieldValue = fieldValue;
                FieldType = fieldType;
                Relation = relationalOperator;

                this.subRuleInfo = new SubRuleInfo(displayName, internalName, ruleOperator, fieldValue, fieldType, this.Relation);
            }
            public override string ToString()
            {
                return DisplayRule;
            }
        }

        /// <summary>
        /// Plain holder for one sub-rule. Its constructor takes values in the same order Save
        /// passes them to MetadataSubRules.
        /// </summary>
        class SubRuleInfo
        {
            public string DisplayName;
            public string InternalName;
            public string RuleOperator;
            public string Value;
            public string Type;
            public string Relation;

            public SubRuleInfo(string displayName, string internalName, string ruleOperator, string fieldValue, string fieldType, string relationalOperator)
            {
                this.DisplayName = displayName;
                this.InternalName = internalName;
                this.RuleOperator = ruleOperator;
                this.Value = fieldValue;
                this.Type = fieldType;
                this.Relation = relationalOperator;
            }
        }

        /// <summary>
        /// Origin of a field in Fieldcombo. LoadFields tags built-ins as SharePointSystemFields and
        /// fields from the TaskSettings as UserDefinedFields.
        /// </summary>
        enum FieldComeFrom
        {
            MetadataFile,
            SharePointSystemFields,
            UserDefinedFields
        }

        /// <summary>
        /// A field offered in Fieldcombo. FieldType is "Number" for the size fields, "Text" for the
        /// other built-ins, and the collection's own type for user-defined fields.
        /// </summary>
        class FieldInfo
        {
            public string FieldName;
            public string FieldCategory;
            public string FieldInternalName;
            public string FieldType;
            public FieldComeFrom FieldFrom;
            public FieldInfo(string fieldName, string fieldCategory, string internalName, string fieldType, FieldComeFrom fieldFrom)
            {
                this.FieldName = fieldName;
                this.FieldCategory = fieldCategory;
                this.FieldInternalName = internalName;
                this.FieldType = fieldType;
                this.FieldFrom = fieldFrom;
            }
            /// <summary>
            /// Combines name and category; for example, the Path field shows as "Path (Web)".
            /// </summary>
            public override string ToString()
            {
                return this.FieldName + " (" + FieldCategory + ")";
            }
            /// <summary>
            /// Same pattern with the internal name. User-defined fields have an empty internal
            /// name, so they give " (Web)".
            /// </summary>
            public string InternalName()
            {
                return this.FieldInternalName + " (" + FieldCategory + ")";
            }
        }
        #endregion
    }
}
