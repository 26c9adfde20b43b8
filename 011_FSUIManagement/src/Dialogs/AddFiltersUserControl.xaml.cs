/*
 * Lets the user build one filter condition in WPF: a property, an operator, a value and an AND/OR
 * connector to the next condition. On load, the control fills the field list from a fixed set
 * chosen by its Tag, then restores any Field, Operator and value preset through its properties.
 * Choosing a field rebuilds the operator list and shows or hides the date picker by the field's
 * name and type. Choosing an operator enables the value inputs, or clears and disables them. The
 * host reads the result through the Get methods, checks it with Validate, and is told through
 * IFilterAction when the remove button is clicked.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Shapes;

namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for AddFiltersUserControl.xaml
    /// </summary>
    public partial class AddFiltersUserControl : UserControl
    {
        #region Variable(s)
        
        /// <summary>
        /// Host callback used only by RemoveButton_Click; the parameterless constructor leaves it
        /// unset and keeps the remove button hidden.
        /// </summary>
        private IFilterAction _filterAction;

        #endregion
        #region Constructor(s)

        /// <summary>
        /// filterAction receives the remove request for this row; isRemoveNeeded decides whether
        /// the remove button is shown at all.
        /// </summary>
        public AddFiltersUserControl(IFilterAction filterAction, bool isRemoveNeeded)
        {
            InitializeComponent();

            this._filterAction = filterAction;
            // Hidden rather than Collapsed, so the button keeps its layout slot and rows with and
            // without it line up the same way.
            if (!isRemoveNeeded)
            {
                this.RemoveButton.Visibility = System.Windows.Visibility.Hidden;
            }
            else
            {
                this.RemoveButton.Visibility = System.Windows.Visibility.Visible;
            }
        }

        /// <summary>
        /// Used where no host callback exists, so the remove button stays hidden.
        /// </summary>
        public AddFiltersUserControl()
        {
            InitializeComponent();

            this.RemoveButton.Visibility = System.Windows.Visibility.Hidden;
        }

        #endregion

        #region Property(ies)

        /// <summary>
        /// Presets for restoring a saved condition; LoadFieldsFS reads them when the control loads,
        /// so they must be set before it is shown to take effect.
        /// </summary>
        public FieldInfo Field { get; set; }
        public string Operator { get; set; }
        public string FilterValue { get; set; }
        public string FilterDateValue { get; set; }

        #endregion

        #region Get Method(s)

        #region GetField

        /// <summary>
        /// Returns null when nothing is selected, because SelectedItem is null then.
        /// </summary>
        public FieldInfo GetField()
        {
            return (FieldInfo)FieldCombo.SelectedItem;
        }

        #endregion

        #region GetOperator

        /// <summary>
        /// Operator items are plain strings added by LoadOperators, so the cast gives the shown
        /// text, or null when nothing is selected.
        /// </summary>
        public string GetOperator()
        {
            return (string)OperatorCombo.SelectedItem;
        }

        #endregion

        #region GetConnectorOperator

        /// <summary>
        /// IsChecked is a nullable bool, so an unchecked or indeterminate AND button both give
        /// "OR".
        /// </summary>
        public string GetConnectorOperator()
        {
            if (AndRdb.IsChecked == true)
            { return "AND"; }
            else
            { return "OR"; }
        }

        #endregion

        #region GetValue

        /// <summary>
        /// Reads the text box or the date picker depending on the selected field's type, and
        /// returns an empty string when no field is selected.
        /// </summary>
        public string GetValue()
        {
            FieldInfo fInfo = (FieldInfo)FieldCombo.SelectedItem;
            if (fInfo != null)
            {
                // Only the literal type "Text" reads the text box; every other type, including
                // numbers, reads the date picker.
                if (fInfo.FieldType == "Text")
                {
                    return ValueTextBox.Text;
                }
                else
                {
                    // SelectedDate is a nullable DateTime, so with no date picked this returns an
                    // empty string; otherwise the date in the current culture's format.
                    return ValuePicker.SelectedDate.ToString();
                }
            }
            // Empty result when no field is selected, so callers need not handle null.
            return "";
        }

        #endregion

        #endregion

        #region Event(s)

        #region UserControl_Loaded

        /// <summary>
        /// Loaded can fire again when the control is re-added to the visual tree; returning early
        /// while the list already has items keeps the fields from being added twice.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (this.FieldCombo.Items.Count > 0)
                return;

            if (this.FieldCombo.Items.Count == 0)
            {
                this.LoadFieldsFS();
            }
        }

        #endregion

        #region LoadFields

        /// <summary>
        /// Tag must be set before loading, since its string picks the field set: "FileProperties"
        /// gives four fields and "SPProperties" gives the longer list; any other value leaves the
        /// list empty.
        /// </summary>
        private void LoadFieldsFS()
        {
            // Every item gets category "File" and source FileProperties, so its display text reads
            // like "File Name in File properties".
            if (this.Tag.ToString() == "FileProperties")
            {
                FieldCombo.Items.Add(new FieldInfo("File Name", "File", "File Name", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Created By", "File", "Created By", "DateTime", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Created At", "File", "Created At", "DateTime", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Last Modified", "File", "Last Modified", "DateTime", FieldComeFrom.FileProperties));
            }
            else if (this.Tag.ToString() == "SPProperties")
            {
                // This list also uses FieldComeFrom.FileProperties and category "File", so
                // FieldFrom and FieldCategory do not tell the two sets apart.
                FieldCombo.Items.Add(new FieldInfo("Audit", "File", "Audit", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Author", "File", "Author", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("CheckedIn", "File", "CheckedIn", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("CheckedOut", "File", "CheckedOut", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Content Type", "File", "Content Type", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Created On", "File", "Created On", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("DMSFileId", "File", "DMSFileId", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("DocIcon", "File", "DocIcon", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Editor", "File", "Editor", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("File Size", "File", "File Size", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("File Type", "File", "File Type", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("GUID", "File", "GUID", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Created By", "File", "Created By", "DateTime", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Created At", "File", "Created At", "DateTime", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Date 1", "File", "Custom Date 1", "DateTime", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Date 2", "File", "Custom Date 2", "DateTime", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Item Order", "File", "Item Order", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Path", "File", "Path", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 1", "File", "Custom Text 1", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 2", "File", "Custom Text 2", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 3", "File", "Custom Text 3", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 4", "File", "Custom Text 4", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 5", "File", "Custom Text 5", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 6", "File", "Custom Text 6", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 7", "File", "Custom Text 7", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 8", "File", "Custom Text 8", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 9", "File", "Custom Text 9", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 10", "File", "Custom Text 10", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 11", "File", "Custom Text 11", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 12", "File", "Custom Text 12", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 13", "File", "Custom Text 13", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 14", "File", "Custom Text 14", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 15", "File", "Custom Text 15", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 16", "File", "Custom Text 16", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 17", "File", "Custom Text 17", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 18", "File", "Custom Text 18", "Text", FieldComeFrom.FileProperties));
                FieldCombo.Items.Add(new FieldInfo("Custom Text 19", "File", "Custom Text 19", "Text", FieldComeFrom.FileProperties));
            }
            // Setting the field selection raises FieldCombo_SelectionChanged at once, which
            // rebuilds the operator list for the first field before the operator index is set
            // here.
            FieldCombo.SelectedIndex = 0;
            OperatorCombo.SelectedIndex = 0;

            // With no preset field the first entry stays selected; with a preset the matching
            // entry replaces it.
            if (this.Field == null)
            {
                FieldCombo.SelectedIndex = 0;
                
            }
            else
            {
                // If no entry matches the preset, the first entry set above stays selected.
                foreach (FieldInfo fInfo in FieldCombo.Items)
                {
                    // Matches on name and category, ignoring case, because the preset is a
                    // separate FieldInfo object and reference equality would never match.
                    if (string.Equals(fInfo.FieldName, this.Field.FieldName, StringComparison.InvariantCultureIgnoreCase) &&
                        string.Equals(fInfo.FieldCategory, this.Field.FieldCategory, StringComparison.InvariantCultureIgnoreCase))
                    {
                        FieldCombo.SelectedItem = fInfo;
                        break;
                    }
                }
            }
            // The later SelectionChanged call already rebuilt the operators for the restored
            // field, so the preset operator is looked up in the right list.
            if (this.Operator == null || string.IsNullOrEmpty(this.Operator))
            {
                OperatorCombo.SelectedIndex = 0;
            }
            else
            {
                // Items are bare strings with no SelectedValuePath, so SelectedValue compares
                // against the strings themselves.
                OperatorCombo.SelectedValue = this.Operator;
            }
            // Only one value is restored: a text preset wins, and the date preset is used only
            // when the text preset is empty.
            if (!string.IsNullOrEmpty(this.FilterValue))
            {
                ValueTextBox.Text = this.FilterValue;
            }
            else if (!string.IsNullOrEmpty(this.FilterDateValue))
            {
                ValuePicker.Text = this.FilterDateValue;
            }
        }

        #endregion

        #region LoadOperators

        /// <summary>
        /// Rebuilds the operator list from flags: relational adds the comparison signs, like adds
        /// the text-match words, contains replaces everything with the single "contains", and
        /// changed appends "has changed". Example: a Text field calls LoadOperators(false), giving
        /// "=", "&gt;", "&lt;", "!=", "is empty", "is not empty", then the constant empty checks.
        /// </summary>
        private void LoadOperators(bool isLikeRequired = true, bool isRelationalOperatorsRequired = true, bool isContainsRequired = false, bool isChangedRequired = false)
        {
            // Clearing drops the selection, which raises OperatorCombo_SelectionChanged with
            // nothing selected before the new items are added.
            OperatorCombo.Items.Clear();
            // The contains flag overrides the other three; with it set only "contains" is offered.
            if (!isContainsRequired)
            {
                if (isRelationalOperatorsRequired)
                {
                    OperatorCombo.Items.Add("=");
                    OperatorCombo.Items.Add(">");
                    OperatorCombo.Items.Add("<");
                    OperatorCombo.Items.Add("!=");
                }
                // These two literal entries are added in every non-contains case, whichever
                // relational or like flags are given.
                OperatorCombo.Items.Add("is empty");
                OperatorCombo.Items.Add("is not empty");

                if (isLikeRequired)
                {
                    OperatorCombo.Items.Add("beginswith");
                    OperatorCombo.Items.Add("endswith");
                    OperatorCombo.Items.Add("contains");
                }

                // Compares the field combo's displayed text with the three property constants; for
                // those fields the constant empty-check operators are left out.
                if(this.FieldCombo.Text != Constants.FileProperty_IsDeleted && this.FieldCombo.Text!=Constants.FileProperty_IsLatestVersion && this.FieldCombo.Text!= Constants.FileProperty_IsShared)
                {
                    OperatorCombo.Items.Add(Constants.IsEmpty);
                    OperatorCombo.Items.Add(Constants.IsNotEmpty);
                }

                // Appended last so it never becomes the default first choice.
                if (isChangedRequired)
                {
                    OperatorCombo.Items.Add("has changed");
                }
            }
            else
            {
                OperatorCombo.Items.Add("contains");
            }
            // Restores the preset operator if there is one; otherwise the first item becomes the
            // default, which depends on the flags above.
            if (string.IsNullOrEmpty(this.Operator))
            {
                OperatorCombo.SelectedIndex = 0;
            }
            else
            {
                // If the preset is not in the rebuilt list, the selection does not land on it.
                OperatorCombo.SelectedValue = this.Operator;
            }
        }

        #endregion

        #region Validate

        /// <summary>
        /// Returns true when the row needs no value or has one, and false when a needed value is
        /// missing; only File and Folder filter types are accepted, every other type gives false.
        /// </summary>
        public bool Validate(FSUIManagement.Wizard.Pages.FilterType filterType)
        {
            FieldInfo fInfo = (FieldInfo)FieldCombo.SelectedItem;
            string selectedOperator = GetOperator();
            // Empty-check operators compare against nothing, so the row is valid without a value
            // for either filter type.
            if ((filterType == FSUIManagement.Wizard.Pages.FilterType.File || filterType == FSUIManagement.Wizard.Pages.FilterType.Folder) &&
                (selectedOperator == Constants.IsEmpty || selectedOperator == Constants.IsNotEmpty))
            {
                return true;
            }
            // For the File type the branches only decide whether the date picker or the text box
            // must be filled; no field selected counts as valid. Example: a field whose FieldType
            // equals Constants.Text and whose box holds only spaces fails, because
            // IsNullOrWhiteSpace treats spaces as empty.
            if (filterType == FSUIManagement.Wizard.Pages.FilterType.File)
            {
                if (fInfo != null)
                {
                    string fieldname = fInfo.FieldName.ToLower();
                    // Date fields are named first, so these names use the picker even if their
                    // FieldType says otherwise.
                    if ((fieldname == Constants.FileProperty_CreatedAt.ToLower()) || (fieldname == Constants.FileProperty_LastModified.ToLower()))
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else if(fieldname ==Constants.FileProperty_Path.ToLower() || fInfo.FieldType == Constants.Text || fInfo.FieldType == Constants.MultiLineText)
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if((fieldname == Constants.FileProperty_Size.ToLower())|| (fieldname == Constants.FileProperty_MajorVersion.ToLower()) ||
                        (fieldname == Constants.FileProperty_MinorVersion.ToLower()) || (fieldname == Constants.FileProperty_SharingId.ToLower()) ||
                        (fieldname == Constants.FileProperty_IsLatestVersion.ToLower()))
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fInfo.FieldType == Constants.Number || fInfo.FieldType == Constants.Currency || fInfo.FieldType ==Constants.NoteNumber)
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fInfo.FieldType == Constants.YesNo)
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fieldname == Constants.FileProperty_DriveItemID.ToLower())
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fieldname == Constants.FileProperty_WebURL.ToLower())
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fInfo.FieldType == Constants.DateTime)
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                }
                // Reached when no field is selected or the required input is filled.
                return true;
            }
            else if (filterType == FSUIManagement.Wizard.Pages.FilterType.Folder)
            {
                if (fInfo != null)
                {
                    string fieldname = fInfo.FieldName.ToLower();
                    // Mirrors the File checks but names the Folder date constants and treats the
                    // folder web URL constant as a text box field.
                    if ((fieldname == Constants.FolderProperty_CreatedAt.ToLower()) || (fieldname == Constants.FolderProperty_LastModified.ToLower()))
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else if (fieldname == Constants.FileProperty_Path.ToLower() || fInfo.FieldType == Constants.Text || fInfo.FieldType == Constants.MultiLineText)
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if ((fieldname == Constants.FileProperty_Size.ToLower()) || (fieldname == Constants.FileProperty_MajorVersion.ToLower()) ||
                        (fieldname == Constants.FileProperty_MinorVersion.ToLower()) || (fieldname == Constants.FileProperty_SharingId.ToLower()) ||
                        (fieldname == Constants.FolderProperty_WebUrl.ToLower()))
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fInfo.FieldType == Constants.Number || fInfo.FieldType == Constants.Currency || fInfo.FieldType == Constants.NoteNumber)
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fInfo.FieldType == Constants.YesNo)
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fieldname == Constants.FileProperty_DriveItemID.ToLower())
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fieldname == Constants.FileProperty_WebURL.ToLower())
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                    else if (fInfo.FieldType == Constants.DateTime)
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text))
                        {
                            return false;
                        }
                    }
                }
                return true;
            }
            // Filter types other than File and Folder are always rejected.
            return false;
        }
        #endregion

        #region ComboboxFields_SelectionChanged_Event

        /// <summary>
        /// Runs both when the user picks a field and when LoadFieldsFS sets the selection. It hides
        /// the date picker first and shows it again only for date fields, then reloads operators to
        /// suit the field. Branch order matters: a field is handled by the first branch whose name
        /// or type matches.
        /// </summary>
        private void FieldCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            FieldInfo fInfo = (FieldInfo)FieldCombo.SelectedItem;
            // Hidden first so a change from a date field to a text field does not leave the picker
            // showing.
            ValuePicker.Visibility = Visibility.Hidden;
            if (fInfo != null)
            {
                string fieldname = fInfo.FieldName.ToLower();
                // Folder date constants are used here for both filter types, so matching File date
                // fields fall through to the DateTime branch.
                if ((fieldname == Constants.FolderProperty_CreatedAt.ToLower()) || (fieldname == Constants.FolderProperty_LastModified.ToLower()))
                {
                    ValuePicker.Visibility = Visibility.Visible;
                    // The date is set before LoadOperators; if the reload selects an empty-check
                    // operator, the operator handler then clears the picker again.
                    ValuePicker.SelectedDate = DateTime.Now;
                    LoadOperators(false);
                }
                else if (fieldname == Constants.FileProperty_Path.ToLower() || fInfo.FieldType == Constants.Text || fInfo.FieldType == Constants.MultiLineText)
                {
                    LoadOperators(false);
                }
                else if ((fieldname == Constants.FileProperty_Size.ToLower()) || (fieldname == Constants.FileProperty_MajorVersion.ToLower()) ||
                        (fieldname == Constants.FileProperty_MinorVersion.ToLower()) || (fieldname == Constants.FileProperty_SharingId.ToLower()))
                {
                    // Size and version style fields get the text-match words and empty checks but
                    // no comparison signs.
                    LoadOperators(true, false);
                }
                else if (fInfo.FieldType == Constants.Number || fInfo.FieldType == Constants.Currency || fInfo.FieldType == Constants.NoteNumber)
                {
                    // Number, currency and note number fields get only "contains".
                    LoadOperators(false, false, true);
                }
                else if (fInfo.FieldType == Constants.YesNo)
                {
                    LoadOperators(false, false, false);
                }
                else if (fieldname == Constants.FileProperty_DriveItemID.ToLower())
                {
                    LoadOperators(false, false, false);
                }
                else if (fieldname == Constants.FileProperty_WebURL.ToLower())
                {
                    LoadOperators(false, false, false);
                }
                else if (fInfo.FieldType == Constants.DateTime)
                {
                    // Here the picker is shown and dated after LoadOperators, so the operator
                    // handler runs first and today's date is set last.
                    LoadOperators(false);
                    ValuePicker.Visibility = Visibility.Visible;
                    ValuePicker.SelectedDate = DateTime.Now;
                }
                else
                {
                    LoadOperators(true, false);
                }
            }
        }
        #endregion
     
        #region RemoveButton_Click
        /// <summary>
        /// Asks the host to remove this row, naming it by Uid; the Tag tells the host which field
        /// set the row belongs to.
        /// </summary>
        private void RemoveButton_Click(object sender, RoutedEventArgs e)
        {
            // Tag is read with ToString, so it must be set before the click.
            _filterAction.Remove(this.Uid, this.Tag.ToString());
        }
        #endregion

        #region OperatorCombo_SelectionChanged
        /// <summary>
        /// Disables value entry for operators that need no value and re-enables it for the others.
        /// </summary>
        private void OperatorCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Null when LoadOperators has just cleared the list.
            if (OperatorCombo.SelectedItem != null)
            {
                // Both inputs are emptied as well as disabled, so GetValue and Validate see no
                // stale value.
                if (OperatorCombo.SelectedItem.ToString() == Constants.IsEmpty ||
                     OperatorCombo.SelectedItem.ToString() == Constants.IsNotEmpty)
                {
                    this.ValueTextBox.Text = "";
                    this.ValueTextBox.IsEnabled = false;
                    this.ValuePicker.Text = "";
                    this.ValuePicker.IsEnabled = false;
                }
                else
                {
                    // Re-enabling does not bring back text cleared by an earlier empty-check
                    // choice.
                    this.ValueTextBox.IsEnabled = true;
                    this.ValuePicker.IsEnabled = true;
                }
            }
        }
        #endregion
        #endregion
    }

    /// <summary>
    /// Item type of the field list; ToString gives the text the combo box shows and that
    /// LoadOperators compares.
    /// </summary>
    public class FieldInfo
    {
        /// <summary>
        /// Shown name, and the key used with FieldCategory to match a preset field.
        /// </summary>
        public string FieldName;
        /// <summary>
        /// Second matching key; every field built here uses "File".
        /// </summary>
        public string FieldCategory;
        /// <summary>
        /// Read by InternalName; in the shown lists it is the same as the display name.
        /// </summary>
        public string FieldInternalName;
        /// <summary>
        /// Type tag such as "Text" or "DateTime" that picks the operators, the input control and
        /// the validation branch.
        /// </summary>
        public string FieldType;
        /// <summary>
        /// Source of the field; every field built here uses FieldComeFrom.FileProperties.
        /// </summary>
        public FieldComeFrom FieldFrom;

        /// <summary>
        /// Stores the arguments as given, with no checks.
        /// </summary>
        public FieldInfo(string fieldName, string fieldCategory, string internalName,
                         string fieldType, FieldComeFrom fieldFrom)
        {
            this.FieldName = fieldName;
            this.FieldCategory = fieldCategory;
            this.FieldInternalName = internalName;
            this.FieldType = fieldType;
            this.FieldFrom = fieldFrom;
        }

        /// <summary>
        /// Example: ("Created At", "File", ...) displays as "Created At in File properties".
        /// </summary>
        public override string ToString()
        {
            return this.FieldName + " " + "in" + " " + this.FieldCategory + " " + "properties";
        }

        /// <summary>
        /// Same pattern as ToString but uses the internal name, so for the fields built here both
        /// strings are equal.
        /// </summary>
        public string InternalName()
        {
            return this.FieldInternalName + " " + "in" + " " + this.FieldCategory + " " + "properties";
        }
    }
}
