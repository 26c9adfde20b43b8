/*
 * A WPF page for editing site filter conditions that are kept in a TaskSettings object shared with
 * the caller. The parameter constructor stores the settings, and OnLoad then either writes the
 * saved WebMetadataRules back into the row controls through Load or adds a blank row. On OK, the
 * current row is checked one field at a time and a warning is shown for the first missing value.
 * When the checks pass, the saved rules are replaced by one rule per SiteFilterInfo through
 * AddFilterwith, and CreateCamlQuery builds the query text that Query returns. Several methods
 * catch exceptions and write the message to the error log instead of rethrowing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Pelvera.XPlica.Exporting.Model;
using System.Windows.Controls.Primitives;
using Pelvera.Windows.Application.Logging;
using System.Xml;
using System.IO;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for SiteConditionsPage.xaml
    /// </summary>
    public partial class SiteConditionsPage : Page
    {
        /// <summary>
        /// Filter rows; OK turns each entry into one saved rule and passes the whole list to
        /// CreateCamlQuery, and the entry count decides which branch both take.
        /// </summary>
        private List<SiteFilterInfo> controlList = new List<SiteFilterInfo>();
        private int counter = 0;
        /// <summary>
        /// The controls of the current row; Load writes into them and OK reads them, so they must
        /// be assigned before either runs.
        /// </summary>
        private ComboBox cboProperty;
        private ComboBox cboOperator;
        private TextBox txtSiteValue;
        private Button btnUpdater;
        private ComboBox cboConnector;
        private ComboBox cboListType;

        private string[] operatorList;
        private string[] connectorList;
        private string[] propertyList;
        /// <summary>
        /// Settings shared with the caller; OK clears and refills its WebMetadataRules in place, so
        /// the caller sees the new rules without any copy being returned.
        /// </summary>
        private TaskSettings _taskSettings;
        /// <summary>
        /// Stays empty until OK passes validation with at least one row; Query returns it as it
        /// stands.
        /// </summary>
        string _camlQuery = string.Empty;

        /// <summary>
        /// Default constructor used to create instance of SiteConditionsPage
        /// </summary>
        public SiteConditionsPage()
        {
            // _taskSettings stays null here, so OnLoad and OK need the constructor that takes
            // settings.
            InitializeComponent();
        }

        /// <summary>
        /// Parametercontructor used to create instance of SiteConditionsPage
        /// </summary>
        /// <param name="settings"></param>
        public SiteConditionsPage(TaskSettings settings)
        {
            InitializeComponent();
            _taskSettings = settings;
            lbDescription.Text = ResourceConstants.Site_condition_description;
        }

        /// <summary>
        /// Function used to load SiteConditionsPage
        /// </summary>
        /// <param name="e"></param>
        protected void OnLoad(EventArgs e)
        {
            try
            {
                // WebMetadataRules must not be null; any exception here, including one from Load
                // or AddRow, is caught and logged below.
                if (_taskSettings.WebMetadataRules.Count > 0)
                {
                    // Saved rules are replayed into the controls; a page with no saved rules
                    // starts with a single empty row instead.
                    Load(_taskSettings.WebMetadataRules);
                }
                else
                {
                    AddRow();
                }
            }
            catch (Exception exc)
            {
                // Only the message is logged, and the page stays as far as it got.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.AddListViewFilterDialogConstants,
                    ResourceConstants.AddListViewFilterDialog, exc.Message);
            }
        }

        /// <summary>
        /// Property to hold camlquery
        /// </summary>
        public string Query
        {
            get
            {
                // Returns the query from the last successful OK, or an empty string before that or
                // after an OK with no rows.
                return _camlQuery;
            }
        }

        /// <summary>
        /// function used to load created condition ,while click update
        /// </summary>
        /// <param name="exportRules"></param>
        private void Load(List<MigrationRules> exportRules)
        {
            try
            {
              
                // i counts from 1, so the first pass adds the row and i equal to the rule count
                // marks the last rule.
                int i = 1;
                foreach (MigrationRules str in exportRules)
                {
                    if (i == 1)
                    {
                        // A row is added only once, before the first rule, so every rule writes
                        // into the same controls and the values of the last rule are the ones that
                        // remain.
                        AddRow();
                    }
                    // The text parsed here is the rule's DisplayRule.
                    string internalName = str.DisplayRule;
                    string selectedDisplayname = string.Empty;
                    string selectedOperator = string.Empty;
                    string selectedConstant = string.Empty;
                    string connectorText = string.Empty;

                    char[] charRemovals = new char[] { '#', ' ', '\'', '(', ')' };
                    // The property name is the text between these two markers; for example, with
                    // the opening marker at index 2 and the closing one at 7, Substring(3, 4)
                    // takes the four characters between them.
                    int firstInternalIndex = internalName.IndexOf(ResourceConstants.OpenComma);
                    int lastInternalIndex = internalName.IndexOf(ResourceConstants.CloseComma);
                    if (i == exportRules.Count)
                    {
                        connectorText = string.Empty;
                    }
                    // Without a closing marker, lastInternalIndex is -1 and the length goes
                    // negative, so Substring throws and the catch ends the loop early.
                    selectedDisplayname = internalName.Substring(firstInternalIndex + 1, lastInternalIndex - firstInternalIndex - 1).Trim();

                    cboProperty.Text = selectedDisplayname;
                    cboConnector.Text = connectorText;
                    // selectedOperator is never filled, so the operator box is always given empty
                    // text here.
                    cboOperator.Text = selectedOperator;

                    // A site-template rule shows the list-type combo and hides the value box; any
                    // other property does the reverse, and OK validates whichever control is
                    // visible.
                    if (selectedDisplayname.Equals(ResourceConstants.Site_Template))
                    {
                        txtSiteValue.Visibility = Visibility.Collapsed;
                        cboListType.Visibility = Visibility.Visible;
                        cboListType.Text = charRemovals.ToString().Trim();
                    }
                    else
                    {
                        cboListType.Visibility = Visibility.Collapsed;
                        txtSiteValue.Visibility = Visibility.Visible;
                        txtSiteValue.Text = charRemovals.ToString().Trim();
                    }
                    i++;
                }
            }
            catch (Exception exc)
            {
                // Rules handled before the exception stay in the controls; the rest are skipped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.AddListViewFilterDialogConstants,
                       ResourceConstants.LoadString, exc.Message);
            }
        }

        /// <summary>
        /// Function used to add rows while click on plus
        /// </summary>
        private void AddRow()
        {
        }


        /// <summary>
        /// Function used to performing selectionchange in property dropdown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnSelectionChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Function used to change the viuslibility of values while change connector 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Function used to clear the content on plus and minus button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnButtonClick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Function used to show condition while clicking plus
        /// </summary>
        private void ShowCondition()
        {
            AddRow();
        }

        /// <summary>
        /// Function used to update rule for exporting condition if click ok button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OK_Button_Click(object sender, EventArgs e)
        {
            // b turns false at the first failed check, and every later check also tests b, so at
            // most one warning is shown per click.
            bool b = true;
            // With no property chosen and no stored rows, nothing happens and the saved rules and
            // query stay as they were.
            if (!string.IsNullOrEmpty(cboProperty.Text) || controlList.Count > 0)
            {
                SiteFilterInfo control = new SiteFilterInfo();

                if (!string.IsNullOrEmpty(cboProperty.Text))
                {
                    // An operator must be picked from the list, since typed text leaves
                    // SelectedItem null.
                    if (cboOperator.SelectedItem == null && b == true)
                    {
                        MessageBox.Show(ResourceConstants.SelectOperatorMessage,
                            ResourceConstants.MsgBoxTitle, MessageBoxButton.OK, MessageBoxImage.Warning);

                        b = false;
                    }
                    // A value is required only while the text box is visible and enabled, and not
                    // when the property text equals the IsNull constant.
                    if (txtSiteValue.Visibility.Equals(Visibility.Visible) && txtSiteValue.IsEnabled && b == true && string.IsNullOrEmpty(txtSiteValue.Text) && !(cboProperty.Text.Equals(ResourceConstants.IsNull)))
                    {
                        MessageBox.Show(ResourceConstants.EnterVefificationValueMessage,
                            ResourceConstants.MsgBoxTitle, MessageBoxButton.OK, MessageBoxImage.Warning);
                        b = false;
                    }
                    // When the list-type combo is showing, its text must not be empty.
                    if (cboListType.Visibility == System.Windows.Visibility.Visible && b == true && string.IsNullOrEmpty(cboListType.Text))
                    {
                        MessageBox.Show(ResourceConstants.EnterVefificationValueMessage,
                            ResourceConstants.MsgBoxTitle, MessageBoxButton.OK, MessageBoxImage.Warning);
                        b = false;
                    }
                }
                if (b)
                {
                    // The saved rules are cleared only once validation passes, so the rules written
                    // below replace the earlier set and a warning leaves the set and both flags as
                    // they were.
                    _taskSettings.WebMetadataRules.Clear();
                    _taskSettings.WebRuleSettings.ApplyMigrationCondition = true;
                    _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied = true;
                    // j counts rows on the multi-row path.
                    int j = 0;
                    foreach (SiteFilterInfo sfi in controlList)
                    {
                        // A single row is added with an empty connector; with several rows each
                        // one is passed strval, which is also empty.
                        if (controlList.Count == 1)
                        {
                            AddFilterwith(string.Empty, sfi);
                        }
                        else if (controlList.Count > 1)
                        {
                            string strval = string.Empty;
                            j = j + 1;


                            AddFilterwith(strval, sfi);
                        }
                    }
                    // With no rows the query is reset to empty, so a query from an earlier OK does
                    // not carry over.
                    if (controlList.Count > 0)
                    {
                        _camlQuery = CreateCamlQuery(controlList);
                    }
                    else
                    {
                        _camlQuery = string.Empty;
                    }

                }
            }
        }

        /// <summary>
        /// Function used to clear the rows created
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btClear_Click(object sender, EventArgs e)
        {
            SiteFilterInfo SiteFilterInfo = new SiteFilterInfo();
            // Clearing starts the row layout again through AddRow.
            AddRow();
        }

        /// <summary>
        /// Function used to add new rule in exporting Condition collection
        /// while click OK button
        /// </summary>
        /// <param name="strAndOr"></param>
        /// <param name="control"></param>
        private void AddFilterwith(string strAndOr, SiteFilterInfo control)
        {
            RuleInfo ruleInfo = null;
            SubRuleInfo oSubRuleInfo = null;
            try
            {
                ruleInfo.SubRule = oSubRuleInfo;
            // Builds the saved rule from the RuleInfo's display and internal names, then copies
            // the six sub-rule fields into a new MetadataSubRules only when a sub-rule is present.
            Pelvera.XPlica.Exporting.Model.MigrationRules rule = new Pelvera.XPlica.Exporting.Model.MigrationRules(ruleInfo.DisplayRule, ruleInfo.InternalRule);
            if (ruleInfo.SubRule != null)
                rule.SubRules = new MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.RuleOperator, ruleInfo.SubRule.Value, ruleInfo.SubRule.Type, ruleInfo.SubRule.Relation);

            // Rules are appended in the order of controlList, so the saved rules keep the order of
            // the rows.
            _taskSettings.WebMetadataRules.Add(rule);
            }
            catch (Exception exc)
            {
                // A failure skips only this rule; the caller's loop goes on with the next row.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.metadataConditionDialog,
                    ResourceConstants.MetadataRules, exc.Message);
            }
        }

        /// <summary>
        /// Function used to create caml queryy
        /// </summary>
        /// <param name="rules"></param>
        public string CreateCamlQuery(List<SiteFilterInfo> rules)
        {
            // The document is created outside the try so that it can still be passed to IndentCAML
            // after a logged exception.
            XmlDocument queryDocument = new XmlDocument();
            try
            {
                XmlElement queryElement = queryDocument.CreateElement(ResourceConstants.QueryConst);
                XmlElement whereElement;
                XmlElement expressionElement;
                // A single rule and several rules take separate branches; an empty list skips both
                // and leaves only the root element.
                if (rules.Count == 1)
                {
                    foreach (SiteFilterInfo query in rules)
                    {
                        whereElement = queryDocument.CreateElement(ResourceConstants.WhereConst);
                        expressionElement = queryDocument.CreateElement(ResourceConstants.EqConst);


                    }
                }
                else if (rules.Count > 0)
                {
                    for (int i = 0; i <= rules.Count - 1; i++)
                    {
                        whereElement = queryDocument.CreateElement(ResourceConstants.WhereConst);
                        expressionElement = queryDocument.CreateElement(ResourceConstants.EqConst);
                    }
                }
                // The Query element becomes the document root once the branches have run.
                queryDocument.AppendChild(queryElement);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.metadataConditionDialog,
                    ResourceConstants.CreateCamlFilter, ex.Message);
            }
            // The serialised text is returned even after a failure, so the caller always gets
            // whatever was built.
            return IndentCAML(queryDocument);
        }


        /// <summary>
        /// Function used to filter operator list
        /// </summary>
        ///<param name="displayName"></param>
        private void GetOperator(string displayName)
        {
            string[] operators = null;

            try
            {
                // Case labels must be compile-time constants, so each ResourceConstants member
                // used here is a const; a name that matches no case falls through without effect.
                switch (displayName)
                {
                    case ResourceConstants.Site_Title:
                        break;
                    case ResourceConstants.Site_URL:
                        break;
                    case ResourceConstants.desc:
                        break;
                    case ResourceConstants.Owner:
                        break;
                    case ResourceConstants.ParentWebUrl:
                        break;
                    case ResourceConstants.Permissons:
                        break;
                    case ResourceConstants.IsNull:
                        break;
                    case ResourceConstants.Site_Template:

                        break;
                }

            }
            catch (Exception exc)
            {
            }
        }

        /// <summary>
        /// Function used to create caml query format 
        /// </summary>
        /// <param name="queryDocument"></param>
        /// <returns></returns>
        private string IndentCAML(XmlDocument queryDocument)
        {

            // Stays null when the document is null or when writing fails before ReadToEnd.
            string returnValue = null;
            if (queryDocument != null)
            {
                MemoryStream memStm = new MemoryStream();
                // The writer sends UTF-16 bytes into memory rather than to a file, and the reader
                // below turns them back into a string.
                XmlTextWriter xtw = new XmlTextWriter(memStm, Encoding.Unicode);

                StreamReader sr = null;

                try
                {

                    xtw.Formatting = System.Xml.Formatting.Indented;
                    // Each nesting level is indented by three spaces.
                    xtw.Indentation = 3;
                    // Only the document's child nodes are written; no XML declaration is added,
                    // since none was created.
                    queryDocument.WriteContentTo(xtw);

                    xtw.Flush();
                    memStm.Flush();
                    // Rewinding to position 0 is needed so that ReadToEnd starts at the first
                    // byte; left at the end, it would read an empty string.
                    memStm.Position = 0;

                    sr = new StreamReader(memStm);
                    returnValue = sr.ReadToEnd();

                }
                catch (Exception exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.metadataConditionDialog,
                        ResourceConstants.indentCaml, exception.Message);
                }
                finally
                {


                    // Closing happens in finally, so the writer and the stream are also released
                    // after a failure.
                    xtw.Close();
                    memStm.Close();
                    sr.Close();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Function used to filter field value
        /// </summary>
        ///<param name="operatorRule"></param>
        ///<param name="fieldName"></param>
        ///<param name="operatorName"></param>
        private void GetFieldValue(string operatorRule, string fieldName, ref string operatorName)
        {
            string fieldValue = string.Empty;
            try
            {
                // The operator part is everything after the first closing marker, trimmed at both
                // ends.
                int indexof = operatorRule.IndexOf(ResourceConstants.CloseComma);
                char[] charRemovals = new char[] { '#', ' ', '\'', '(', ')' };
                operatorRule = operatorRule.Substring(indexof + 1).Trim();

                // IsNull and NotEqual are matched case-insensitively under the invariant culture,
                // and the text is returned as the operator exactly as it appeared.
                if (string.Equals(operatorRule, ResourceConstants.IsNull, StringComparison.InvariantCultureIgnoreCase) || string.Equals(operatorRule, ResourceConstants.NotEqual, StringComparison.InvariantCultureIgnoreCase))
                {
                    operatorName = operatorRule;
                }
                else if (operatorRule.Contains(ResourceConstants.Equals))
                {
                    // Substring skips as many characters as the Equals constant has, counted from
                    // the start, so the value is read correctly only when the constant begins the
                    // text.
                    operatorName = ResourceConstants.Equals;
                    // Trimming removes any hash, space, quote or parenthesis at both ends; for
                    // example, " 'Home'" becomes Home.
                    string fieldVales = operatorRule.Substring(operatorName.Length).Trim(charRemovals);
                }
                else
                {
                    // Without the opening marker, IndexOf returns -1 and Substring(0, -1) throws;
                    // the empty catch swallows this and operatorName keeps the caller's value.
                    int firstoperatorName = operatorRule.IndexOf(ResourceConstants.OpenParentheses);
                    operatorName = operatorRule.Substring(0, firstoperatorName);
                    int length = operatorRule.Length - firstoperatorName;
                    // With "(" as the marker, "Contains('Team')" gives firstoperatorName 8,
                    // operatorName "Contains", and length 16 - 8 = 8; TrimEnd then strips only the
                    // trailing characters, leaving "('Team".
                    string temp = operatorRule.Substring(firstoperatorName, length).TrimEnd(charRemovals);
                }

            }
            catch (Exception exc)
            {
            }
        }


        private void Button_Click(object sender, RoutedEventArgs e)
        {
        }
    }

    /// <summary>
    /// Groups the controls of one filter row (property, operator, value box, connector, list-type
    /// combo and update button) with a row count.
    /// </summary>
    public class SiteFilterInfo
    {
        #region Properties

        private ComboBox _propertyValue;
        private TextBox _constantValue;
        private ComboBox _operatorValue;
        private ComboBox _connectorValue;
        private ComboBox _listType;
        private Button _updaterValue;
        private int _count;
        /// <summary>
        /// Stores the count just as setting Count does.
        /// </summary>
        public void RowCreator(int count)
        {
            _count = count;
        }

        public int Count { get { return _count; } set { _count = value; } }

        /// <summary>
        /// Getter and Setter used to get and set Field ComboBox value
        /// </summary>
        public ComboBox PropertyValue
        {
            get { return _propertyValue; }
            set { _propertyValue = value; }
        }

        /// <summary>
        /// Getter and Setter used to get and set Operator ComboBox value
        /// </summary>
        public ComboBox OperatorValue
        {
            get { return _operatorValue; }
            set
            {
                _operatorValue = value;
            }
        }

        /// <summary>
        /// Getter and Setter used to get and set Value TextBox value
        /// </summary>
        public TextBox ConstantValue
        {
            get { return _constantValue; }
            set { _constantValue = value; }
        }

        /// <summary>
        /// Getter and Setter used to get and set Connector ComboBox value
        /// </summary>
        public ComboBox ConnectorValue
        {
            get { return _connectorValue; }
            set { _connectorValue = value; }
        }

        /// <summary>
        /// Getter and Setter used to get and set Updater Button value
        /// </summary>
        public Button UpdaterValue
        {
            get { return _updaterValue; }
            set { _updaterValue = value; }
        }

        /// <summary>
        /// Getter and Setter used to get and set ListType ComboBox value
        /// </summary>
        public ComboBox SiteType
        {
            // SiteType reads and writes the _listType field.
            get { return _listType; }
            set { _listType = value; }
        }
        #endregion
    }
}
