/*
 * Builds one row of a filter editor: a field combo, an operator combo, a text box or date picker
 * for the value, an And/OR choice and an optional Remove button. When the control loads with an
 * empty field list, LoadFieldsSP fills it from the string in Tag and then applies the preset
 * Field, Operator, FilterValue and FilterDateValue, so Tag and those properties must be set before
 * Loaded. Each field selection runs FieldCombo_SelectionChanged, which rebuilds the operator list
 * through LoadOperators and shows the date picker for date-like fields; choosing Blank or NotBlank
 * disables the value inputs. Owners read the row through the Get methods and check it with
 * Validate. Remove calls carry the row's Uid and Tag.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Collections.Generic;
using System.Linq;
using SPUIManagement.Wizards.Views;

using FSUIManagement;
using FSUIManagement.Dialogs;
namespace SPUIManagement.SPUIUserControl
{
    /// <summary>Page where User select Filters for interact.</summary>
    public partial class AddFiltersUserControl : UserControl
    {
        #region Variable

        /// <summary>
        /// To call the method
        /// </summary>
        private IFilterAction _filterAction;
        #endregion

        #region Constructor
        /// <summary>
        /// filterAction must be non-null whenever isRemoveNeeded is true, because
        /// RemoveButton_Click calls it without a check.
        /// </summary>
        public AddFiltersUserControl(IFilterAction filterAction, Boolean isRemoveNeeded)
        {
            // Must run first: the named XAML elements such as RemoveButton, FieldCombo and
            // OperatorCombo are only assigned inside InitializeComponent.
            InitializeComponent();
            _filterAction = filterAction;
            // if isRemoveNeeded = false hide 'Remove' button
            if (isRemoveNeeded == false)
            {
                RemoveButton.Visibility = Visibility.Collapsed;
            }
            else
            {
                RemoveButton.Visibility = Visibility.Visible;
            }
        }
        /// <summary>
        /// Contructor
        /// </summary>
        public AddFiltersUserControl()
        {
            InitializeComponent();
            // This constructor leaves _filterAction unset, so it also hides Remove, which keeps
            // RemoveButton_Click out of reach for rows built this way.
            RemoveButton.Visibility = Visibility.Collapsed;
        }
        /// <summary>
        /// Preset values read once by LoadFieldsSP; they have no effect if set after the control
        /// has loaded and filled its field list.
        /// </summary>
        public string Field { get; set; }
        /// <summary>
        /// Also reapplied by LoadOperators on every field change, so a preset operator survives
        /// each rebuild of the operator list when the new list contains it.
        /// </summary>
        public string Operator { get; set; }
        /// <summary>
        /// Copied into the value text box only when non-empty.
        /// </summary>
        public string FilterValue { get; set; }
        /// <summary>
        /// Assigned as picker text after the field selection has set the picker to DateTime.Now, so
        /// a non-empty value replaces that default.
        /// </summary>
        public string FilterDateValue { get; set; }
        #endregion

        #region POUBlicMethods

        /// <summary>
        /// Return filed 
        /// </summary>
        /// <returns>Field</returns>
        public FieldInfo GetField()
        {
            // The combo holds only FieldInfo items from LoadFieldsSP, so the cast holds; the
            // result is null when nothing is selected.
            return ((FieldInfo)FieldCombo.SelectedItem);
        }

        /// <summary>
        /// Return Operator
        /// </summary>
        /// <returns>Operator</returns>
        public string GetOperator()
        {
            // Operator items are plain strings from CurrentConstants; returns null when no
            // operator is selected.
            return (string)OperatorCombo.SelectedItem;
        }

        /// <summary>
        /// Return Operator between condition 
        /// </summary>
        /// <returns>Operator</returns>
        public string GetConnectorOperator()
        {
            // IsChecked is a nullable bool, so an unchecked or indeterminate And button both fall
            // through to "OR"; callers must match these exact spellings, which differ in case.
            if (AndRdb.IsChecked == true)
            {
                return "And";
            }
            return "OR";
        }

        /// <summary>
        /// Return Text value
        /// </summary>
        /// <returns>Text value</returns>
        public string GetValue()
        {
            // Returns an empty string when no field is selected, and the value's source otherwise
            // depends on the field's type.
            FieldInfo Info = (FieldInfo)FieldCombo.SelectedItem;
            if (Info != null)
            {
                // Single-line text and Note fields read the text box; every other field type reads
                // the date picker.
                if (Info.FieldType == CurrentConstants.StrSingleLineText || Info.FieldType == "Note")
                {
                    return ValueTextBox.Text;
                }
                else
                {
                    // SelectedDate is a nullable DateTime; with no date chosen, ToString yields an
                    // empty string, otherwise the date is formatted in the current culture.
                    return ValuePicker.SelectedDate.ToString();
                }
            }
            return "";
        }
        #endregion
        #region Loaded

        /// <summary>Onload loads the fields when none are loaded yet.</summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Loaded can fire again when the control re-enters the visual tree; returning here
            // keeps the fields from being added twice and keeps the user's selection.
            if (FieldCombo.Items.Count > 0)
                return;
            if (FieldCombo.Items.Count == 0)
                LoadFieldsSP();
        }

        /// <summary>Load fields in FieldCombo according to the Tag</summary>
        private void LoadFieldsSP()
        {
            // Tag must be set before loading, or ToString throws; its value picks which fixed
            // field set is offered, and no server query is made here.
            if (this.Tag.ToString() == CurrentConstants.StrFilesInLibraryListItem)
            {
                // Arguments are display name, category, internal name, type and origin; here
                // internal name always equals display name.
                FieldCombo.Items.Add(new FieldInfo("Document ID", CurrentConstants.StrSPFields, "Document ID", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("Modified", CurrentConstants.StrSPFields, "Modified", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
            }
            else if (this.Tag.ToString() == CurrentConstants.StrFilterToGetListItemInFolder)
            {
                // A folder-listing Tag gets four fields: File Size, File Size Display, Path and
                // Modified.
                FieldCombo.Items.Add(new FieldInfo("File Size", CurrentConstants.StrSPFields, "File Size", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("File Size Display", CurrentConstants.StrSPFields, "File Size Display", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("Path", CurrentConstants.StrSPFields, "Path", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("Modified", CurrentConstants.StrSPFields, "Modified", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
            }
            else
            {
                // Any other Tag starts with these six common fields.
                FieldCombo.Items.Add(new FieldInfo("Title", CurrentConstants.StrSPFields, "Title", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("Name", CurrentConstants.StrSPFields, "Name", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("File Size", CurrentConstants.StrSPFields, "File Size", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("File Size Display", CurrentConstants.StrSPFields, "File Size Display", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("Path", CurrentConstants.StrSPFields, "Path", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                FieldCombo.Items.Add(new FieldInfo("Folder Child Count", CurrentConstants.StrSPFields, "Folder Child Count", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));

                // A folder Tag adds three more fields, for nine in total; the library-item Tag
                // adds five more, for eleven; any other Tag keeps only the six common fields.
                if (this.Tag.ToString() == CurrentConstants.StrFolderItem)
                {
                    FieldCombo.Items.Add(new FieldInfo("Document ID", CurrentConstants.StrSPFields, "Document ID", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                    FieldCombo.Items.Add(new FieldInfo("Modified", CurrentConstants.StrSPFields, "Modified", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                    // Typed "Note", so FieldCombo_SelectionChanged offers text operators, Validate
                    // requires text box input, and GetValue reads the text box.
                    FieldCombo.Items.Add(new FieldInfo("$Folder", CurrentConstants.StrSPFields, "$Folder", "Note", FieldComeFrom.SharePointSystemFields));              
                }
                else if (this.Tag.ToString() == CurrentConstants.StrFilterToGetListItemInLibrary)
                {
                    FieldCombo.Items.Add(new FieldInfo("Document ID", CurrentConstants.StrSPFields, "Document ID", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                    // Also typed "Note", unlike the other library fields, which use the
                    // single-line text type.
                    FieldCombo.Items.Add(new FieldInfo("Check In Comment", CurrentConstants.StrSPFields, "Check In Comment", "Note", FieldComeFrom.SharePointSystemFields));
                    FieldCombo.Items.Add(new FieldInfo("Modified", CurrentConstants.StrSPFields, "Modified", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                    FieldCombo.Items.Add(new FieldInfo("Created By", CurrentConstants.StrSPFields, "Created By", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                    FieldCombo.Items.Add(new FieldInfo("Modified By", CurrentConstants.StrSPFields, "Modified By", CurrentConstants.StrSingleLineText, FieldComeFrom.SharePointSystemFields));
                }
            }


            // Selecting an item raises FieldCombo_SelectionChanged, which builds the operator list
            // before the operator preset below is applied.
            if (Field == null || string.IsNullOrEmpty(Field))
            {
                FieldCombo.SelectedIndex = 0;
            }
            else
            {
                foreach (FieldInfo info in FieldCombo.Items)
                {
                    // Matches the display name, not the internal name, ignoring case, so a Field
                    // of "modified" selects the "Modified" item; if nothing matches, the field
                    // selection is left as it is.
                    if (string.Equals(info.FieldName, Field, StringComparison.InvariantCultureIgnoreCase))
                    {
                        FieldCombo.SelectedItem = info;
                        break;
                    }
                }
            }
            // The operator items are plain strings with no value path, so SelectedValue selects
            // the item equal to the Operator string itself.
            if (string.IsNullOrEmpty(Operator))
            {
                OperatorCombo.SelectedIndex = 0;
            }
            else
            {
                OperatorCombo.SelectedValue = Operator;
            }
            // Empty presets leave the inputs untouched, so the picker keeps the DateTime.Now
            // default set by the field selection.
            if (!(string.IsNullOrEmpty(FilterValue)))
            {
                ValueTextBox.Text = FilterValue;
            }
            if (!(string.IsNullOrEmpty(FilterDateValue)))
            {
                ValuePicker.Text = FilterDateValue;
            }
        }

        /// <summary>Load Operators after loading FieldCombo according to field</summary>
        private void LoadOperators(bool isLikeRequired = true, bool isRelationalOperatorsRequired = true, bool isContainsRequired = false, bool isChangedRequired = false)
        {
            // Runs on every field change, so the old operators are cleared first or the lists
            // would accumulate; clearing also raises OperatorCombo_SelectionChanged with no
            // selected item.
            OperatorCombo.Items.Clear();
            // Contains mode offers only Includes; otherwise >= and <= are always offered. For
            // example, a Counter field with all flags false gets >=, <=, Blank and NotBlank, which
            // is four items.
            if (!isContainsRequired)
            {
                // Date-like fields pass true here and false for like operators, which gives =, >,
                // <, !=, >=, <=, Blank and NotBlank, eight items in all.
                if (isRelationalOperatorsRequired)
                {
                    OperatorCombo.Items.Add(CurrentConstants.StrOpEqualsToTag);
                    OperatorCombo.Items.Add(CurrentConstants.StrOpGreaterThanTag);
                    OperatorCombo.Items.Add(CurrentConstants.StrOpLessThanTag);
                    OperatorCombo.Items.Add(CurrentConstants.StrOpNotEqualsToTag);
                }
                OperatorCombo.Items.Add(CurrentConstants.StrOpGreaterThanEqualToTag);
                OperatorCombo.Items.Add(CurrentConstants.StrOpLessThanEqualToTag);

                if (isLikeRequired)
                {
                    OperatorCombo.Items.Add(CurrentConstants.StrOpBeginsWithTag);
                    OperatorCombo.Items.Add(CurrentConstants.StrOpContainsTag);
                    OperatorCombo.Items.Add(CurrentConstants.StrOpEndsWithTag);
                }
                // Blank and NotBlank are withheld when the field combo's text equals one of these
                // three constants.
                if (FieldCombo.Text != CurrentConstants.StrFieldHasFullResolution && FieldCombo.Text != CurrentConstants.StrFieldHasThumbnailSize && FieldCombo.Text != CurrentConstants.StrFileExtension)
                {
                    OperatorCombo.Items.Add(CurrentConstants.StrBlankTag);
                    OperatorCombo.Items.Add(CurrentConstants.StrNotBlankTag);
                }

                if (isChangedRequired)
                {
                    OperatorCombo.Items.Add(CurrentConstants.StrOpChangedTag);
                }
            }
            else
            {
                OperatorCombo.Items.Add(CurrentConstants.StrOpIncludesTag);
            }


            // With no preset, the first operator is selected; for a Counter field that is the
            // greater-than-or-equal tag.
            if (string.IsNullOrEmpty(Operator))
            {
                OperatorCombo.SelectedIndex = 0;
            }
            else
            {
                OperatorCombo.SelectedValue = Operator;
            }
        }
        #endregion
        #region Methods

        /// <summary>Function check all missing. </summary>
        public bool Validate(FilterType filterType)
        {
            // A null field skips every field rule below, so a row with no field passes for any of
            // the four filter types.
            FieldInfo Info = (FieldInfo)FieldCombo.SelectedItem;
            // Blank and NotBlank take no value, so a row with either is complete.
            if (GetOperator() == CurrentConstants.StrBlankTag || GetOperator() == CurrentConstants.StrNotBlankTag)
            {
                return true;
            }
            // The Web, List, Folder and File branches apply the same ordered rules, and the first
            // rule whose name or type matches decides; filter types outside these four return
            // false at the end.
            if (filterType == FilterType.Web)
            {
                if (Info != null)
                {
                    // Lowercased so display names compare against the lowercase literals
                    // regardless of their case.
                    string FieldName = Info.FieldName.ToLower();
                    if (FieldName == "created" || FieldName == "modified")
                    {
                        // Created and Modified are checked by name before any type rule, so they
                        // need a picked date even when typed as text.
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "checkedoutfiles" || Info.FieldType == "Note" || Info.FieldType == "Text")
                    {
                        // Name checks and type checks share this branch, so a "Note" field such as
                        // Check In Comment needs non-blank text.
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "currentuserhasgroup" | FieldName == "currentuserhasright" | FieldName == "currentuserhasscope" | FieldName == "currentuserhasuserright")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "folder_path" | Info.FieldType == "library_path" | Info.FieldType == "list_path")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Counter")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "file size")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "child count")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Date")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }

                }
                // Reached when no field is selected or the matched rule found its input filled.
                return true;
            }
            else if (filterType == FilterType.List)
            {
                // Same rules as the Web branch.
                if (Info != null)
                {
                    string FieldName = Info.FieldName.ToLower();
                    if (FieldName == "created" || FieldName == "modified")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "checkedoutfiles" || Info.FieldType == "Note" || Info.FieldType == "Text")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "currentuserhasgroup" | FieldName == "currentuserhasright" | FieldName == "currentuserhasscope" | FieldName == "currentuserhasuserright")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "folder_path" | Info.FieldType == "library_path" | Info.FieldType == "list_path")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Counter")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "file size")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldName == "child count")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Date")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }

                }
                return true;
            }
            else if (filterType == FilterType.Folder)
            {
                // Same rules as the Web branch, with the lowercased name held in a variable named
                // FieldType.
                if (Info != null)
                {
                    string FieldType = Info.FieldName.ToLower();
                    if (FieldType == "created" || FieldType == "modified")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "checkedoutfiles" || Info.FieldType == "Note" || Info.FieldType == "Text")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "currentuserhasgroup" | FieldType == "currentuserhasright" | FieldType == "currentuserhasscope" | FieldType == "currentuserhasuserright")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "folder_path" | Info.FieldType == "library_path" | Info.FieldType == "list_path")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Counter")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "file size")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "child count")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Date")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }

                }
                return true;
            }
            else if (filterType == FilterType.File)
            {
                // Same rules as the Web branch.
                if (Info != null)
                {
                    string FieldType = Info.FieldName.ToLower();
                    if (FieldType == "created" || FieldType == "modified")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "checkedoutfiles" || Info.FieldType == "Note" || Info.FieldType == "Text")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "currentuserhasgroup" | FieldType == "currentuserhasright" | FieldType == "currentuserhasscope" | FieldType == "currentuserhasuserright")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "folder_path" | Info.FieldType == "library_path" | Info.FieldType == "list_path")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Counter")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "file size")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (FieldType == "child count")
                    {
                        if (string.IsNullOrWhiteSpace(ValueTextBox.Text.Trim()))
                        {
                            return false;
                        }
                    }
                    else if (Info.FieldType == "Date")
                    {
                        if (ValuePicker.Text == string.Empty)
                        {
                            return false;
                        }
                    }
                }
                return true;
            }

            // Any other filter type is treated as invalid.
            return false;
        }

        /// <summary>OnSelectionChanged load operatorCombo after selecting field </summary>
        private void FieldCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The picker is hidden first and shown again only for date-like fields, so switching
            // from a date field to a text field hides it.
            FieldInfo Info = (FieldInfo)FieldCombo.SelectedItem;
            ValuePicker.Visibility = System.Windows.Visibility.Collapsed;
            if (Info != null)
            {
                string s = Info.FieldName.ToLower();
                // The branches follow the same order as Validate, so the operators offered and the
                // inputs required stay in step for each field.
                if (s == "created" || s == "modified")
                {
                    ValuePicker.Visibility = System.Windows.Visibility.Visible;
                    this.LoadOperators(false, true, false, false);
                    // Set after the operators are built; LoadFieldsSP later replaces this default
                    // when FilterDateValue is non-empty.
                    ValuePicker.SelectedDate = DateTime.Now;
                }
                else if (s == "checkedoutfiles" || Info.FieldType == "Note" || Info.FieldType == "Text")
                {
                    this.LoadOperators(false, true, false, false);
                }
                else if (s == "currentuserhasgroup" | s == "currentuserhasright" | s == "currentuserhasscope" | s == "currentuserhasuserright")
                {
                    // User-rights fields get like operators plus >= and <=, but not =, >, < or !=.
                    this.LoadOperators(true, false, false, false);
                }
                else if (Info.FieldType == "folder_path" | Info.FieldType == "library_path" | Info.FieldType == "list_path")
                {
                    // Path-typed fields offer only Includes.
                    this.LoadOperators(false, false, true, false);
                }
                else if (Info.FieldType == "Counter")
                {
                    this.LoadOperators(false, false, false, false);
                }
                else if (s == "file size")
                {
                    this.LoadOperators(false, false, false, false);
                }
                else if (s == "child count")
                {
                    this.LoadOperators(false, false, false, false);
                }
                else if (Info.FieldType == "Date")
                {
                    ValuePicker.Visibility = System.Windows.Visibility.Visible;
                    this.LoadOperators(false, true, false, false);
                    ValuePicker.SelectedDate = DateTime.Now;
                }
                else
                {
                    // Fields that match no rule, including single-line text fields named other
                    // than Created or Modified, get like operators without the four relational
                    // ones.
                    this.LoadOperators(true, false, false, false);
                }
            }
        }

        private void btnRemoveSelectedList_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary> Remove filter from configured filters.</summary>
        /// <param name="sender">RemoveButton</param>
        /// <param name="e">RoutedEventArgs</param>
        private void RemoveButton_Click(object sender, RoutedEventArgs e)
        {
            // Passes this row's Uid and Tag so the owner can tell which row to drop; Tag must be
            // non-null here.
            _filterAction.Remove(this.Uid, this.Tag.ToString());
        }
        #endregion

        private void OperatorCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // SelectedItem is null while LoadOperators clears the list, so the guard keeps
            // ToString from failing there.
            if (OperatorCombo.SelectedItem != null)
            {
                if (OperatorCombo.SelectedItem.ToString() == CurrentConstants.StrBlankTag || OperatorCombo.SelectedItem.ToString() == CurrentConstants.StrNotBlankTag)
                {
                    // Blank and NotBlank need no value, so both inputs get the StrConditionEmpty
                    // placeholder and are locked; Validate passes such rows before reading them.
                    ValueTextBox.Text = CurrentConstants.StrConditionEmpty;
                    ValueTextBox.IsEnabled = false;
                    ValuePicker.Text = CurrentConstants.StrConditionEmpty;
                    ValuePicker.IsEnabled = false;
                }
                else
                {
                    // Other operators unlock the inputs without changing what they hold.
                    ValueTextBox.IsEnabled = true;
                    ValuePicker.IsEnabled = true;
                }
            }
        }
    }

    /// <summary>Configure properties for Fields. </summary>
    public class FieldInfo
    {
        /// <summary>
        /// The display label: matched against the Field preset, lowercased for the name rules, and
        /// shown by ToString.
        /// </summary>
        public string FieldName;
        public string FieldCategory;
        public string FieldInternalName;
        /// <summary>
        /// Compared to literals such as "Note", "Text", "Date", "Counter" and the three path types,
        /// and to StrSingleLineText in GetValue.
        /// </summary>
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
        /// Supplies the text the combo shows for each item; a field Path in category C shows as
        /// "Path [C]".
        /// </summary>
        public override string ToString()
        {
            return (FieldName + " [" + FieldCategory + "]");
        }

        /// <summary>
        /// Same format as ToString but with the internal name; for the fields LoadFieldsSP adds,
        /// both give the same string.
        /// </summary>
        public string InternalName()
        {
            return (FieldInternalName + " [" + FieldCategory + "]");
        }
    }
}
