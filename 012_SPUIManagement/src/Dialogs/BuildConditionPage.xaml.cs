/*
 * Edits the migration filter conditions for either folders or documents inside one TaskSettings
 * object. The constructor fixes the mode and seeds _fieldInfoList with built-in fields. OnLoad
 * then appends the task's own fields and either reloads the stored rules for that mode or starts
 * one empty row. LoadOperators keeps each row's value inputs and operator list consistent with the
 * chosen field and type, ValidateControls checks a row before it is accepted, and OK_Button_Click
 * resets the stored rules for the active mode. CreateCamlQuery and IndentCAML produce an indented
 * XML string, and most methods log failures rather than throw them.
 */
namespace SPUIManagement.Dialogs
{
    using System;
    using System.Text;
    using System.Windows;
    using System.Windows.Controls;
    using System.Xml;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting;

    using FSUIManagement.Dialogs;
    public partial class BuildConditionPage : Page
    {
        #region Variable
        /// <summary>
        /// Row counter; btClear_Click sets it back to 0 before adding a fresh first row.
        /// </summary>
        int counter;
        /// <summary>
        /// Controls of the row being edited. LoadOperators and ValidateControls read and change
        /// these fields, so they must refer to a row's controls before either runs; while they are
        /// null, those methods throw inside their try blocks and only log.
        /// </summary>
        System.Windows.Controls.ComboBox cboProperty;
        System.Windows.Controls.ComboBox cboOperator;
        System.Windows.Controls.TextBox tbValue;
        System.Windows.Controls.DatePicker datePicker;
        System.Windows.Controls.Button btnUpdater;
        System.Windows.Controls.ComboBox cboConnector;
        System.Windows.Controls.ComboBox cboModifiedDateValue;
        System.Windows.Controls.Button btnEdit;
        System.Windows.Controls.ComboBox cbFieldType;
        System.Windows.Controls.ComboBox cbBooleanValue;
        /// <summary>
        /// One RuleInformation per condition row, each holding that row's controls.
        /// </summary>
        System.Collections.Generic.List<SPUIManagement.Dialogs.RuleInformation> controlList = new System.Collections.Generic.List<SPUIManagement.Dialogs.RuleInformation>();
        string[] operatorList;
        string[] connectorList;
        string[] fieldTypeList;
        /// <summary>
        /// Query text returned read-only through the Query property.
        /// </summary>
        string _camlQuery = string.Empty;
        /// <summary>
        /// Target settings object; it stays null when the parameterless constructor is used, so
        /// OnLoad and OK_Button_Click then fail inside their try blocks and only log.
        /// </summary>
        Pelvera.XPlica.Exporting.Model.TaskSettings _taskSettings;
        System.Collections.Generic.List<SPUIManagement.Dialogs.FieldInfo> _fieldInfoList = new System.Collections.Generic.List<SPUIManagement.Dialogs.FieldInfo>();
        /// <summary>
        /// Cleared by ValidateControls whenever a row passes every check.
        /// </summary>
        string _lastProperty = string.Empty;
        /// <summary>
        /// Chooses between the folder rule set and the item rule set in every method that touches
        /// _taskSettings.
        /// </summary>
        bool _IsFolderQuery;

        #endregion

        /// <summary>
        /// Builds the page with no settings and an empty field list; _IsFolderQuery stays false, so
        /// this instance behaves as a document query.
        /// </summary>
        public BuildConditionPage()
        {
        
            InitializeComponent();

        }

        public BuildConditionPage(bool IsFolderQuey, TaskSettings setting)
        {
            InitializeComponent();
            _IsFolderQuery = IsFolderQuey;
            _taskSettings = setting;
            
          

            #region System field
            // Built-in fields offered in both modes; the third argument is the internal name, for
            // example "Author" behind the "Created By" label.
            _fieldInfoList.Add(new FieldInfo("Created By", "System Field", "Author", "Single line of text", FieldComeFrom.SharePointSystemFields));
            _fieldInfoList.Add(new FieldInfo("Modified By", "System Field", "Editor", "Single line of text", FieldComeFrom.SharePointSystemFields));
            _fieldInfoList.Add(new FieldInfo("Created", "System Field", "Created", "Date and Time", FieldComeFrom.SharePointSystemFields));
            _fieldInfoList.Add(new FieldInfo("Modified", "System Field", "Modified", "Date and Time", FieldComeFrom.SharePointSystemFields));
            _fieldInfoList.Add(new FieldInfo("ID", "System Field", "ID", "Number", FieldComeFrom.SharePointSystemFields));
            _fieldInfoList.Add(new FieldInfo("Version", "System Field", "Version", "Number", FieldComeFrom.SharePointSystemFields));
            // Folder mode shows path and name under folder labels. Document mode reuses
            // FileDirRef, uses Filename for the name, and adds the file's modified date and size.
            // Size is tagged UserDefinedFields, unlike the other built-ins.
            if (_IsFolderQuery)
            {
                _fieldInfoList.Add(new FieldInfo("Folder Path", "System Field", "FileDirRef", "Single line of text", FieldComeFrom.SharePointSystemFields));
                _fieldInfoList.Add(new FieldInfo("Folder Name", "System Field", "FileLeafRef", "Single line of text", FieldComeFrom.SharePointSystemFields));
            }
            else
            {
                _fieldInfoList.Add(new FieldInfo("Document Path", "System Field", "FileDirRef", "Single line of text", FieldComeFrom.SharePointSystemFields));
                _fieldInfoList.Add(new FieldInfo("Document Name", "System Field", "Filename", "Single line of text", FieldComeFrom.SharePointSystemFields));
                _fieldInfoList.Add(new FieldInfo("Document Modified Date", "System Field", "File_x0020_Modified", "Date and Time", FieldComeFrom.SharePointSystemFields));
                _fieldInfoList.Add(new FieldInfo("Size", "System Field", "File_x0020_Size", "Number", FieldComeFrom.UserDefinedFields));
            }
            #endregion

            // The page title names the kind of query, and lbDescription explains how to skip
            // filtering.
            if (IsFolderQuey)
            {
                Title = "Folder query condition";
                lbDescription.Text = "You can migrate only Folder(s) matching query condition.To ignore folder filtering, click Clear button";
            }
            else
            {
                Title = "Document query condition";
                lbDescription.Text = "You can migrate only Data File(s) matching query condition.To ignore document filtering, click Clear button";

            }
        }




        /// <summary>
        /// Resets only the current mode's stored rules and leaves the other mode's rules untouched.
        /// It then switches that mode's migration condition on, with MigrateIfRuleSatisfied set to
        /// true.
        /// </summary>
        void OK_Button_Click(object sender, System.EventArgs e)
        {
            try
            {
                //Clear Previous Rules..
                if (_IsFolderQuery)
                {
                    _taskSettings.FolderMetadataRules.Clear();
                    _taskSettings.FolderRuleSettings.ApplyMigrationCondition = true;
                    _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied = true;
                }
                else
                {
                    _taskSettings.ItemMetadataRules.Clear();
                    _taskSettings.ItemRuleSettings.ApplyMigrationCondition = true;
                    _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "OK_Button_Click", ex.Message);
            }
        }


        /// <summary>
        /// Drops both the built-in and the loaded fields; nothing in this class adds the
        /// constructor's built-ins back afterwards.
        /// </summary>
        private void Cancel_Button_Click(object sender, System.EventArgs e)
        {
            _fieldInfoList.Clear();
        }
        #region Methods
        /// <summary>
        /// Appends one entry per FieldNameCollection item with an empty internal name, so only
        /// display name and type identify these fields. Each call appends again, so a second call
        /// lists them twice. Stored rules take priority over a blank row: a document page with
        /// ItemMetadataRules loads those, a folder page with FolderMetadataRules loads those, and
        /// otherwise one empty row is added.
        /// </summary>
        protected void OnLoad(System.EventArgs e)
        {


            try
            {

                foreach (FieldNameCollection collection in _taskSettings.FieldNameCollection)
                {
                    _fieldInfoList.Add(new FieldInfo(collection.DisplayName, "System Field", "", collection.FieldType, FieldComeFrom.UserDefinedFields));
                }

                if (!_IsFolderQuery && _taskSettings.ItemMetadataRules.Count > 0)
                {
                    Load(_taskSettings.ItemMetadataRules);
                }
                else if ((_IsFolderQuery) && (_taskSettings.FolderMetadataRules.Count > 0))
                {
                    Load(_taskSettings.FolderMetadataRules);
                }
                else
                {
                    AddRow();
                }


            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "OnLoad", ex.Message);
            }
        }
        void OnButtonClick(object sender, System.EventArgs e)
        {
        }
        void OnSelectionChanged(object sender, System.EventArgs e)
        {
        }
        void OnChanged(object sender, System.EventArgs e)
        {
        }
        void OnTextChanged(object sender, System.EventArgs e)
        {

        }
        void OnPropertyChanged(object sender, System.EventArgs e)
        {
        }


        void AddRow()
        {

        }

        void Load(System.Collections.Generic.List<Pelvera.XPlica.Exporting.Model.MigrationRules> exportRules)
        {

        }

        /// <summary>
        /// Works on a fresh XmlDocument and returns IndentCAML's text of it. If an exception
        /// occurs, it is logged and whatever the document holds at that point is still formatted
        /// and returned.
        /// </summary>
        public string CreateCamlQuery(System.Collections.Generic.List<RuleInformation> ruleList)
        {
            XmlDocument xmlDoc = new XmlDocument();
            try
            {

                XmlElement whereElement = xmlDoc.CreateElement("Where");

            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "CreateCamlQuery", ex.Message);
            }
            return IndentCAML(xmlDoc);
        }

        #region Methods
        private void GetOperator(string displayName, string metadata)
        {
            string operatorName = string.Empty;

            try
            {
                switch (displayName)
                {
                    case "Contains":
                        break;
                    case "<>":
                        break;
                    case "=":
                        break;
                    case ">":
                        break;
                    case "<":
                        break;
                    case ">=":
                        break;
                    case "<=":
                        break;
                    case "Membership.CurrentUser{Name}":
                        break;
                    case "IsNull":
                        if (!string.IsNullOrEmpty(metadata))
                        {
                        }
                        break;
                    case "IsNotNull":
                        if (!string.IsNullOrEmpty(metadata))
                        {
                        }
                        break;
                    case "BeginsWith":
                        break;
                    case "BeginsWith(CurrentUser)":
                        break;
                    default:
                        {
                        }
                        break;
                }


            }
            catch (Exception)
            { }
        }
        public string Query
        {
            get { return _camlQuery; }
        }

        /// <summary>
        /// Writes the document's content with three-space indentation into a UTF-16 memory stream
        /// and reads it back as a string. Returns null for a null document, and also when writing
        /// fails, because outputString is set only after a complete read.
        /// </summary>
        string IndentCAML(XmlDocument queryDocument)
        {
            string outputString = null;

            if (queryDocument != null)
            {
                System.IO.MemoryStream stream = new System.IO.MemoryStream();
                System.Xml.XmlTextWriter indentedWriter = new System.Xml.XmlTextWriter(stream, System.Text.Encoding.Unicode);
                System.IO.StreamReader reader = null;

                try
                {
                    indentedWriter.Formatting = System.Xml.Formatting.Indented;
                    indentedWriter.Indentation = 3;
                    queryDocument.WriteContentTo(indentedWriter);
                    indentedWriter.Flush();
                    stream.Flush();
                    // Rewinds so the reader starts at the first byte; left at the end, ReadToEnd
                    // would return an empty string.
                    stream.Position = 0;

                    reader = new System.IO.StreamReader(stream);
                    outputString = reader.ReadToEnd();
                }
                catch (Exception ex)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "IndentCAML", ex.Message);
                }
                finally
                {
                    // Closed in finally so the writer and stream are released even when writing
                    // throws.
                    indentedWriter.Close();
                    stream.Close();
                    if (reader != null)
                        reader.Close();
                }

            }
            return outputString;
        }
        private double GetSizeFromBytesToKB(double sizeInBytes)
        {
            return 0;


        }
        /// <summary>
        /// Parses stored rule text whose operator part follows the first ')' and reports the
        /// operator through operatorName. Example: "(Title) = 'abc'" loses everything through ")"
        /// and is trimmed to "= 'abc'". That text has no "&lt;" but contains "=", so operatorName
        /// becomes "=" and the value trims to abc.
        /// </summary>
        private Func<string> GetFieldValue(string operatorRule, string fieldName, ref string operatorName)
        {

            string value = string.Empty;

            try
            {
                // With no ")" present, IndexOf gives -1, so the start index becomes 0 and the
                // whole text is kept.
                int operatorStartIndex = operatorRule.IndexOf(")") + 1;
                char[] trimChars = { '#', ' ', '\'', '(', ')' };
                operatorRule = operatorRule.Substring(operatorStartIndex).Trim();

                // IsNull and IsNotNull match regardless of case and carry no value, so the
                // remaining text itself becomes the operator name.
                if (string.Equals(operatorRule, "IsNull", StringComparison.InvariantCultureIgnoreCase) || string.Equals(operatorRule, "IsNotNull", StringComparison.InvariantCultureIgnoreCase))
                {
                    operatorName = operatorRule;
                }
                else if (operatorRule.Contains("<"))
                {

                    // Branch order matters: "<" is tested before "=", so "<=" lands here with
                    // operator "<". opVal is the text between the last "]" and the final
                    // character.
                    string opVal = operatorRule.Substring(operatorRule.LastIndexOf("]") + 1, operatorRule.Length - 1 - (operatorRule.LastIndexOf("]") + 1));
                    operatorName = "<";

                    if (!string.Equals(opVal, "Now", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(opVal, "Day", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(opVal, "IsoYearWeek", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(opVal, "Month", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(opVal, "Quarter", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(opVal, "Week", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(opVal, "Year", StringComparison.InvariantCultureIgnoreCase) && string.Equals(opVal, "Today", StringComparison.InvariantCultureIgnoreCase))
                    {
                    }

                }
                else if (operatorRule.Contains("="))
                {

                    // Reached for "=" and also for ">=", since that contains "=". The first
                    // character is dropped, then hash, space, quote and bracket characters are
                    // trimmed from both ends of the value.
                    operatorName = "=";
                    string localOperator = operatorRule.Substring(operatorName.Length).TrimStart(trimChars).TrimEnd(trimChars);

                }
                else
                {
                    // Fallback for text without the earlier markers: the operator is the single
                    // character at the first ">". Without ">", IndexOf returns -1, Substring
                    // throws, and the catch logs the error.
                    int index = operatorRule.IndexOf(">");
                    operatorName = operatorRule.Substring(index, 1);
                    int remain = operatorRule.Length - index;
                    string localOperator = operatorRule.Substring(index, remain).TrimStart(trimChars).TrimEnd(trimChars);
                }

            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "GetFieldValue", ex.Message);
            }

            return null;
        }
        /// <summary>
        /// Adjusts which value input is visible and which operators are offered for the current
        /// row. All of this runs only when sender.Text is not empty; empty text does
        /// nothing.
        /// </summary>
        private void LoadOperators(ComboBox sender, bool reset)
        {

            try
            {

                if (!string.IsNullOrEmpty(sender.Text))
                {
                    // Hides every value input first; each branch below then shows at most one of
                    // them.
                    tbValue.Visibility = System.Windows.Visibility.Hidden;
                    cbBooleanValue.Visibility = System.Windows.Visibility.Hidden;
                    datePicker.Visibility = System.Windows.Visibility.Hidden;
                    if (cboProperty.Text.Equals("Modified"))
                    {
                        // The ninth entry, "Today", is toggled. With nine items it is removed and
                        // the list stays hidden. With eight, "Today" is appended and the list is
                        // shown. Any other count just shows the list.
                        if (cboModifiedDateValue.Items.Count == 9)
                            cboModifiedDateValue.Items.RemoveAt(8);
                        else
                        {
                            if (cboModifiedDateValue.Items.Count == 8)
                                cboModifiedDateValue.Items.Add("Today");

                            cboModifiedDateValue.Visibility = System.Windows.Visibility.Visible;
                        }

                    }
                    else if (cbFieldType.Text.Equals("Yes/No"))
                    {

                        tbValue.Visibility = System.Windows.Visibility.Hidden;
                        datePicker.Visibility = System.Windows.Visibility.Hidden;
                        cboModifiedDateValue.Visibility = System.Windows.Visibility.Hidden;
                        cbBooleanValue.Visibility = System.Windows.Visibility.Visible;
                    }
                    else if (cboProperty.Text.Equals("Created") || cboProperty.Text.Equals("Modified") || cbFieldType.Text.Equals("Date and Time"))
                    {
                        // "Modified" is already taken by the first branch, so this one is reached
                        // for "Created" or for any "Date and Time" field.
                        tbValue.Visibility = System.Windows.Visibility.Hidden;
                        cbBooleanValue.Visibility = System.Windows.Visibility.Hidden;
                        datePicker.Visibility = System.Windows.Visibility.Visible;
                        cboModifiedDateValue.Visibility = System.Windows.Visibility.Hidden;
                    }
                    else
                    {
                        tbValue.Visibility = System.Windows.Visibility.Visible;
                        datePicker.Visibility = System.Windows.Visibility.Hidden;
                        cboModifiedDateValue.Visibility = System.Windows.Visibility.Hidden;
                        cbBooleanValue.Visibility = System.Windows.Visibility.Hidden;
                    }

                    // With no field picked from the list, the field type combo is enabled so the
                    // type can be set by hand.
                    if (cboProperty.SelectedItem == null)
                    {
                        cbFieldType.IsEnabled = true;
                    }
                    // Null tests take no value, so every value input is disabled for them and
                    // re-enabled for any other operator.
                    if (cboOperator.Text.Equals("IsNull") || cboOperator.Text.Equals("IsNotNull"))
                    {
                        tbValue.IsEnabled = false;
                        datePicker.IsEnabled = false;
                        cbBooleanValue.IsEnabled = false;
                    }
                    else
                    {
                        tbValue.IsEnabled = true;
                        datePicker.IsEnabled = true;
                        cbBooleanValue.IsEnabled = true;
                    }

                    // "<" stays only while the sender shows "Modified" or "Created"; otherwise it
                    // is removed, and this method never adds it back.
                    if (!(sender.Text.Equals("Modified") || (sender.Text.Equals("Created"))))
                        cboOperator.Items.Remove("<");
                    // Person, choice, yes/no and managed metadata fields, plus the two "By" system
                    // fields, lose the data-presence operators. Other types get each one back
                    // once, since the Contains check prevents duplicates.
                    if (cbFieldType.Text.Equals("Person or Group") || cbFieldType.Text.Equals("Choice") || cbFieldType.Text.Equals("Yes/No") || cbFieldType.Text.Equals("Managed Metadata") || cboProperty.Text.Equals("Created By") || cboProperty.Text.Equals("Modified By"))
                    {
                        cboOperator.Items.Remove("Contains Data");
                        cboOperator.Items.Remove("Does Not Contain Data");

                    }
                    else
                    {
                        if (!cboOperator.Items.Contains("Contains Data"))
                            cboOperator.Items.Add("Contains Data");
                        if (!cboOperator.Items.Contains("Does Not Contain Data"))
                            cboOperator.Items.Add("Does Not Contain Data");
                    }


                    // Text-like types get Contains, IsNull, IsNotNull and BeginsWith at the top.
                    // They are inserted only when "Contains" is absent, so repeated calls don't
                    // duplicate them.
                    if (cbFieldType.Text.Equals("Single line of text") || cbFieldType.Text.Equals("Person or Group") || cbFieldType.Text.Equals("Managed Metadata"))
                    {
                        if (!cboOperator.Items.Contains("Contains"))
                        {
                            cboOperator.Items.Insert(0, "Contains");
                            cboOperator.Items.Insert(1, "IsNull");
                            cboOperator.Items.Insert(2, "IsNotNull");
                            cboOperator.Items.Insert(3, "BeginsWith");
                        }

                    }
                    else if (cbFieldType.Text.Equals("Number") || cbFieldType.Text.Equals("Currency"))
                    {
                        // Number and Currency replace the whole list with just the two null tests,
                        // discarding anything added above, including "Contains Data".
                        cboOperator.Items.Clear();
                        cboOperator.Items.Add("IsNull");
                        cboOperator.Items.Add("IsNotNull");
                    }
                    else
                    {
                        // Any other type keeps its list but loses the four text operators.
                        cboOperator.Items.Remove("Contains");
                        cboOperator.Items.Remove("IsNull");
                        cboOperator.Items.Remove("IsNotNull");
                        cboOperator.Items.Remove("BeginsWith");
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "LoadOperators", ex.Message);
            }
        }
        /// <summary>
        /// Checks the current row in a fixed order: field, field type, operator, date-choice value,
        /// boolean value, connector. Only the first failure is reported, because each later test
        /// also requires result to still be true. The connector is checked only when CheckConnector
        /// is true. If a check throws, the error is logged and result is returned as it stood.
        /// </summary>
        private bool ValidateControls(bool CheckConnector)
        {
            bool result = true;
            try
            {


                // A field name typed into the combo counts even when nothing is selected; both
                // must be missing to fail.
                if (string.IsNullOrEmpty(cboProperty.Text) && cboProperty.SelectedItem == null)
                {
                    MessageBox.Show("Select the field", "Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                    result = false;
                }
                if (string.IsNullOrEmpty(cbFieldType.Text) & result)
                {
                    MessageBox.Show("Select the field type", "Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                    result = false;
                }
                if (cboOperator.SelectedItem == null & result)
                {
                    MessageBox.Show("Select the operator", "Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                    result = false;
                }
                // The date-choice value is required only while that combo is visible, which
                // LoadOperators decides.
                if ((cboModifiedDateValue.Visibility == Visibility.Visible) & result)
                {
                    if (string.IsNullOrEmpty(cboModifiedDateValue.Text))
                    {
                        MessageBox.Show("Enter the value", "Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                        result = false;
                    }

                }
                if (cbBooleanValue.Visibility == Visibility.Visible)
                {
                    if (result)
                    {
                        // A visible boolean value is not required for IsNull or IsNotNull, which
                        // take no value.
                        if (!cboOperator.Text.Equals("IsNull") && !cboOperator.Text.Equals("IsNotNull"))
                        {
                            if (string.IsNullOrEmpty(cbBooleanValue.Text))
                            {
                                MessageBox.Show("Enter the value", "Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                                result = false;
                            }
                        }
                    }

                }
                if (cboConnector.SelectedItem == null && result && CheckConnector)
                {
                    MessageBox.Show("Select the connector", "Error", MessageBoxButton.OK, MessageBoxImage.Warning);
                    result = false;
                }
                if (result)
                    _lastProperty = string.Empty;




            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "ValidateControls", ex.Message);
            }
            return result;
        }


        /// <summary>
        /// Resets the row counter and starts over with a new row through AddRow.
        /// </summary>
        void btClear_Click(object sender, EventArgs e)
        {
            try
            {

                RuleInformation info = new RuleInformation();
                counter = 0;
                AddRow();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildCondition", "btClear_Click", ex.Message);
            }
        }
        #endregion
        #endregion
    }

}
