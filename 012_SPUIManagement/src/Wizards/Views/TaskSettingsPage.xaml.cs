/*
 * A WPF wizard page that edits a task's name, description and colour category, checks the name,
 * and writes the values back into the TaskSettings object held by the host MovingPage.
 * TaskSettingsPage_Loaded calls Load only once, and Load fills the boxes and rebuilds the category
 * combo from CategoryManager, with a "[ None ]" entry added as a fallback. Validate checks the
 * typed name, Update copies the fields back, and Save also stores each mapping page's template
 * under the task name before calling TaskSettings.Save. Scheduling is handed to
 * SPScheduleTaskPage, which calls back through ISchedultTaskAction to recolour the schedule
 * checkbox and switch the host's Finish button. ColorInfo and ColorToSolidBrushConverter supply
 * the combo items and their colour swatches.
 */
using System;
using System.Globalization;
using System.Windows.Controls;
using System.Windows.Media;
using System.Xml;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using TaskSettings = Pelvera.XPlica.Exporting.Model.TaskSettings;
using TaskManagerBase = Pelvera.XPlica.TaskManagerBase;
using QuanoVex;
using System.Collections.Generic;
using Pelvera.Dockit.AllList;
using Pelvera.Windows.Application.Logging;
using SPUIManagement.Dialogs;
using System.IO;

using FSUIManagement;
namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for TaskSettingsPage.xaml
    /// </summary>
    public partial class TaskSettingsPage : Page, ISchedultTaskAction
    {
        /// <summary>
        /// Host wizard page; supplies the TaskSettings, the Finish button, the dialog border and
        /// the right pane this page writes to.
        /// </summary>
        SPUIPage.MovingPage _movingPage;
        /// <summary>
        /// Same object as _movingPage.TaskSettings at construction; Load and Save use this
        /// reference while Validate and Update go through _movingPage, so both act on one object
        /// only while the host keeps that instance.
        /// </summary>
        TaskSettings _taskSettings;
        private string _userName;
        /// <summary>
        /// Guards Load so it runs on the first Loaded event only; WPF raises Loaded again each time
        /// the page re-enters the visual tree, and reloading would overwrite the user's edits.
        /// </summary>
        bool _isLoaded = false;
        public TaskSettingsPage(SPUIPage.MovingPage movingPage)
        {
            _taskSettings = movingPage.TaskSettings;
            _movingPage = movingPage;
            InitializeComponent();

        }


        private void DeserializeCategory()
        {
            try
            {
                // Clearing Items also clears SelectedItem, so every caller has to reselect
                // afterwards, which SetBlank and SetCategoryColor do.
                cbColor.Items.Clear();
                Dictionary<string, string> taskCategories = CategoryManager.DeserializeGroups();
                foreach (var item in taskCategories)
                {
                    try
                    {
                        // Each value is a colour string such as "#FF00FF00" or "Red"; an
                        // unparseable one makes ConvertFromString throw, and the inner catch logs
                        // it and skips just that entry.
                        var color = (Color)ColorConverter.ConvertFromString(item.Value);
                        var colorName = item.Key;
                        cbColor.Items.Add(new ColorInfo(color, colorName));
                    }
                    catch (Exception ex)
                    {

                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "DeserializeCategory", ex.Message);
                    }

                }
                // Runs after all categories are added, so "[ None ]" ends up last in the list and
                // becomes the selection.
                SetBlank();

            }
            catch (Exception ex)
            {
                // Catches a failure in DeserializeGroups itself; the combo has already been
                // cleared, so it is left empty and SetBlank is not reached.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "DeserializeCategory", ex.Message);
            }
        }


        /// <summary>
        /// Adds the white "[ None ]" entry only if no item already has that name, and changes the
        /// selection only when it adds it; the same instance is added and selected, which matters
        /// because ColorInfo has no Equals override and SelectedItem matches by reference.
        /// </summary>
        private void SetBlank()
        {
            ColorInfo blankValue = new ColorInfo(Colors.White, "[ None ]");
            bool blankFound = false;
            foreach (var item in cbColor.Items)
            {
                try
                {
                    // An item that is not a ColorInfo throws InvalidCastException here; it is
                    // logged and the scan goes on.
                    if (((ColorInfo)item).Name == "[ None ]")
                    {
                        blankFound = true;
                        break;
                    }

                }
                catch (Exception ex)
                {

                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "SetBlank", ex.Message);
                }

            }
            if (!blankFound)
            {
                cbColor.Items.Add(blankValue);
                cbColor.SelectedItem = blankValue;
            }

        }

        public bool Validate()
        {
            // The raw, untrimmed text is written to TaskName before any check, so it is stored
            // even when validation fails.
            _movingPage.TaskSettings.TaskName = txtExportTaskName.Text;
            new TaskManagerBase();
            // Trimmed first, so a name of only spaces such as "   " counts as empty; this rule
            // applies even when the box is read-only.
            if (txtExportTaskName.Text.Trim().Length == 0)
            {
                errorMessagePanel.Visibility = System.Windows.Visibility.Visible;
                ErrorTextBox.Text = "Task name cannot be empty.";
                return false;
            }
            // Load makes the box read-only once a task already has a name, so an existing task
            // skips the remaining rules, including the existing-name test.
            if (!txtExportTaskName.IsReadOnly)
            {
                // Length is measured after trimming: 100 characters pass and 101 fail.
                if (txtExportTaskName.Text.Trim().Length > 100)
                {
                    errorMessagePanel.Visibility = System.Windows.Visibility.Visible;
                    ErrorTextBox.Text = "Task name cannot exceed 100 characters.";
                    return false;
                }
                // "." and ".." get their own message; any other name with a dot, such as "Task.1",
                // falls through to the next check.
                if (txtExportTaskName.Text.Trim() == "." || txtExportTaskName.Text.Trim() == "..")
                {
                    errorMessagePanel.Visibility = System.Windows.Visibility.Visible;
                    ErrorTextBox.Text = "Task name is not valid.";
                    return false;
                }
                if (txtExportTaskName.Text.Trim().Contains("."))
                {
                    errorMessagePanel.Visibility = System.Windows.Visibility.Visible;
                    ErrorTextBox.Text = "Task name cannot contain '.'.";
                    return false;
                }
                if (!TaskManagerBase.IsValidFileName(txtExportTaskName.Text.Trim()))
                {
                    errorMessagePanel.Visibility = System.Windows.Visibility.Visible;
                    ErrorTextBox.Text = string.Format("Task name cannot contain any of the following characters: {0}", "\\ / : * ? \" < > |");
                    return false;
                }
                // Runs last, so a name that breaks several rules reports only the first failing
                // rule.
                if (TaskManagerBase.IsTaskExists(txtExportTaskName.Text.Trim()))
                {
                    errorMessagePanel.Visibility = System.Windows.Visibility.Visible;
                    ErrorTextBox.Text = "A task with the name '" + txtExportTaskName.Text.Trim() + "' already exists.";
                    return false;
                }
            }
            return true;
        }

        public void Update()
        {
            // Copies the trimmed name and description; unlike Save it stores no templates,
            // category or user context.
            _movingPage.TaskSettings.TaskName = txtExportTaskName.Text.Trim();
            _movingPage.TaskSettings.Description = txtDescription.Text.Trim();
            // Contains is an ordinal, case-sensitive test: "DataExport" matches, "export" does
            // not.
            if (_movingPage.TaskSettings.TaskType.Contains("Export") || _movingPage.TaskSettings.TaskType.Contains("Import"))
            {
                _movingPage.TaskSettings.Metadata.DoesContinueWithWarnings = false;
            }
            _movingPage.TaskSettings.TaskName = txtExportTaskName.Text.Trim();
            // Passes fixed flags, whereas Save passes the task's IsScheduleTask as the first
            // argument.
            _movingPage.TaskSettings.Save(true, false, false);
        }

        private void SerializeGroups()
        {
            // Skipped when the combo is empty, as happens after the outer catch in
            // DeserializeCategory.
            if (cbColor.Items.Count > 0)
            {
                try
                {
                    var filePath = Pelvera.DMS.TaskManager.CategoryFilePath;
                    // The file is created with an empty root first, because XmlDocument.Load
                    // throws on a missing file.
                    if (!File.Exists(filePath))
                    {
                        CreateFile(filePath);

                    }

                    var xmlDocument = new XmlDocument();
                    xmlDocument.Load(filePath);

                    var segmentList = xmlDocument.GetElementsByTagName("Sgm");
                    if (segmentList != null)
                    {
                        var tasktNameFound = false;

                        var segmentIndex = 0;
                        // segmentIndex ends as the position of the first "Sgm" element that has a
                        // child whose text equals the task name, or as the number of "Sgm"
                        // elements if none does; if the third one matches it is 2.
                        foreach (var item in segmentList)
                        {
                            var groupElement = (XmlElement)item;
                            // Declaring the loop variable as XmlElement casts every child, so a
                            // text or comment child throws InvalidCastException, which the outer
                            // catch logs.
                            foreach (XmlElement groupChildElement in groupElement.ChildNodes)
                            {
                                if (groupChildElement.InnerText == _movingPage.TaskSettings.TaskName)
                                {
                                    tasktNameFound = true;
                                    break;
                                }
                            }
                            if (tasktNameFound)
                            {
                                break;
                            }

                            segmentIndex = segmentIndex + 1;
                        }
                    }
                    if (segmentList != null)
                    {
                        foreach (var item in segmentList)
                        {
                            var groupElement = (XmlElement)item;
                        }
                    }

                    // The document is written back to the same path, so the file ends in
                    // XmlDocument's own formatting.
                    xmlDocument.Save(filePath);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "SerializeGroups", ex.Message);
                }
            }
        }


        /// <summary>
        /// Writes an XML declaration and an empty &lt;Segments/&gt; root so the file can be loaded
        /// later; a null encoding lets XmlTextWriter use its default.
        /// </summary>
        private void CreateFile(string filePath)
        {
            var xmlTextWriter = new XmlTextWriter(File.Create(filePath), null);
            xmlTextWriter.WriteStartDocument();
            xmlTextWriter.WriteStartElement("Segments");
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.WriteEndDocument();
            xmlTextWriter.Flush();
            // Close also closes the FileStream from File.Create, releasing the file before
            // SerializeGroups reopens it with XmlDocument.Load.
            xmlTextWriter.Close();
        }
        public void Initialize()
        {

        }
        /// <summary>
        /// This fills the fields from the stored settings and resets the error panel. It then
        /// rebuilds the category list and selects the task's saved category, or "[ None ]".
        /// </summary>
        public void Load()
        {
            txtExportTaskName.Text = _taskSettings.TaskName;
            txtDescription.Text = _taskSettings.Description;

            errorMessagePanel.Visibility = System.Windows.Visibility.Collapsed;
            ErrorTextBox.Text = "";
            if (!string.IsNullOrEmpty(_taskSettings.TaskName))
            {
                // Only ever set to true here; nothing on this page makes the box editable again.
                txtExportTaskName.IsReadOnly = true;
            }

            if (_taskSettings.IsScheduleTask)
            {
                // Orange marks a scheduled task, and Finish is disabled while a schedule is set;
                // SetScheduled and RemoveScheduled apply the same two states.
                ScheduleCheckBox.Background = Brushes.Orange;
                this._movingPage.btnFinish.IsEnabled = false;
            }
            else
            {
                var blackConverter = new BrushConverter();
                // "#FF333333" is an opaque dark grey, used as the unscheduled background.
                var brushBlack = (Brush)blackConverter.ConvertFromString("#FF333333");
                ScheduleCheckBox.Background = brushBlack;
                this._movingPage.btnFinish.IsEnabled = true;
            }
            DeserializeCategory();
            // Runs after DeserializeCategory, because that call clears the items this one
            // searches.
            SetCategoryColor(_taskSettings.Category);
        }
        public void Save()
        {
            // The trimmed name doubles as the name under which each mapping template is saved.
            string templateName = txtExportTaskName.Text.Trim();
            // The ?. skips the step when the host is null, and a missing settings page or mapping
            // page skips it too; a lookup field is set only when SaveAsTemplate returns true.
            if (_movingPage?._spMigrationSettingsPage != null && _movingPage._spMigrationSettingsPage.columnMappingPage != null)
            {
                if (this._movingPage._spMigrationSettingsPage.columnMappingPage.SaveAsTemplate(templateName))
                {
                    _taskSettings.IsColumnMappingYes = true;
                    _taskSettings.Lookup.ColumnMappingTemplate = templateName;
                }
            }
            if (_movingPage?._spMigrationSettingsPage != null && _movingPage._spMigrationSettingsPage.permissionMappingPage != null)
            {
                if (this._movingPage._spMigrationSettingsPage.permissionMappingPage.SaveAsTemplate(templateName))
                {
                    _taskSettings.Lookup.PermissionMappingTemplate = templateName;
                }
            }
            if (_movingPage?._spMigrationSettingsPage != null && _movingPage._spMigrationSettingsPage.domainMappingPage != null)
            {
                if (this._movingPage._spMigrationSettingsPage.domainMappingPage.SaveAstemplate(templateName))
                {
                    _taskSettings.Lookup.DomainTemplateName = templateName;
                }
            }
            if (_movingPage?._spMigrationSettingsPage != null && _movingPage._spMigrationSettingsPage.userMappingPage != null)
            {
                if (this._movingPage._spMigrationSettingsPage.userMappingPage.SaveAsTemplate(templateName))
                {
                    _taskSettings.Lookup.UserTemplateName = templateName;
                }
            }

            if (_movingPage?._spMigrationSettingsPage != null && _movingPage._spMigrationSettingsPage.siteandListTemplatePage != null)
            {
                if (this._movingPage._spMigrationSettingsPage.siteandListTemplatePage.SaveAsTemplate(templateName))
                {
                    // Writes through _movingPage.TaskSettings rather than _taskSettings; they are
                    // the same object while the host keeps its original settings.
                    _movingPage.TaskSettings.Lookup.ListCreationOptionTemplateName = templateName;
                }
            }
            _taskSettings.IsUpgradedTask = true;
            _taskSettings.TaskName = txtExportTaskName.Text.Trim();
            _taskSettings.Description = txtDescription.Text.Trim();
            _taskSettings.Metadata.DoesContinueWithWarnings = false;
            // Needs a selected item; DeserializeCategory and SetBlank leave "[ None ]" selected
            // when nothing else was chosen.
            _taskSettings.Category = ((ColorInfo)cbColor.SelectedItem).Name;
            _taskSettings.TaskName = txtExportTaskName.Text.Trim();

            if (string.IsNullOrEmpty(_taskSettings.DestinationSite.UserContextName))
            {
                // Filled only when empty, in the form "MYDOMAIN\someuser", from the Windows
                // account running the process.
                _taskSettings.DestinationSite.UserContextName = System.Environment.UserDomainName + @"\" + System.Environment.UserName;
            }

            // The schedule state is passed as the first flag, so a scheduled and an unscheduled
            // task are saved differently.
            _taskSettings.Save(_taskSettings.IsScheduleTask, true, false);
        }



        private void txtExportTaskName_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Hides a stale validation message as soon as the name is edited; the null check
            // covers TextChanged being raised while the XAML is still loading.
            if (txtExportTaskName != null)
            {
                errorMessagePanel.Visibility = System.Windows.Visibility.Collapsed;
            }
        }
        private void cmbScheduledTask_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            InvalidateScheduleSettings();
        }
        private void cmdPassword_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            var setpasswordpage = new SetPasswordPage();
            // ShowDialog is modal and blocks this handler until the password window closes.
            setpasswordpage.ShowDialog();
        }
        private void cmdAdvanced_Click(object sender, System.Windows.RoutedEventArgs e)
        {
        }

        #region Monthly Related Events
        private void nudDay_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
        }
        #endregion
        private void dtpStartTime_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            DisplayScheduleDescription();
        }

        private void dtpStartTime_KeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            DisplayScheduleDescription();
        }

        private void DisplayScheduleDescription()
        {
            try
            {
                // Reads the trigger list without changing it; any exception, such as from a null
                // ScheduleSettings, is logged rather than let out of the UI event.
                if (_movingPage.TaskSettings.ScheduleSettings.Triggers != null)
                {
                    if (_movingPage.TaskSettings.ScheduleSettings.Triggers.Count != 0)
                    {

                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "DisplayScheduleDescription", ex.Message);
            }


        }
        private void InvalidateScheduleTaskMonthly()
        {
        }
        private void InvalidateScheduleSettings()
        {
            DisplayScheduleDescription();
        }
        private void SaveScheduleSettings()
        {
            try
            {
                //#SAVE ACTION
                var actions = new List<ScheduleTaskAction>();
                // The Actions list is replaced by a single action; wrapping the name in quotes, so
                // My Task becomes "My Task", keeps a name with spaces as one runner argument.
                var action = new ScheduleTaskAction
                {
                    ScheduleTaskRunnerArguments = @"""" + _movingPage.TaskSettings.TaskName + @""""
                };
                actions.Add(action);
                _movingPage.TaskSettings.ScheduleSettings.Actions = actions;
                //#SAVE TRIGGER
                var triggers = new List<ScheduleTrigger>();
                var trigger = new ScheduleTrigger();
                if (_movingPage.TaskSettings.ScheduleSettings.Triggers != null)
                {
                    if (_movingPage.TaskSettings.ScheduleSettings.Triggers.Count != 0)
                    {
                    }
                }
                trigger.EnableSchedule = true;
                // A new enabled trigger is stored only when there is no trigger list; an existing
                // list, even an empty one, is kept as it is.
                if (_movingPage.TaskSettings.ScheduleSettings.Triggers == null)
                {
                    triggers.Add(trigger);
                    _movingPage.TaskSettings.ScheduleSettings.Triggers = triggers;
                }
                // Called last, after the actions and triggers have been assigned.
                SerializeGroups();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "SaveScheduleSettings", ex.Message);
            }
        }
        private int ValidateMonthlySettings()
        {
            return -1;
        }
        //date format
        private DateTime ParseDateTime(string dateValue)
        {
            // Format "MM/dd/yyyy HH:mm:ss" with a null provider uses the current culture, so '/'
            // and ':' follow its separators; any failure, including null input, falls back to the
            // current time.
            DateTime dateTime = DateTime.Now;
            try
            {
                dateTime = DateTime.ParseExact(dateValue, "MM/dd/yyyy HH:mm:ss", null);
            }
            catch (Exception)
            {
                dateTime = DateTime.Now;
            }

            return dateTime;
        }
        //date format
        private DateTime ParseDate(string dateValue)
        {
            DateTime dateTime = DateTime.Now;
            try
            {
                // Day-month-year with dashes, culture-invariant; a success has time 00:00, but the
                // fallback keeps the current time of day.
                dateTime = DateTime.ParseExact(dateValue, "dd-MM-yyyy", CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                dateTime = DateTime.Now;
            }

            return dateTime;
        }
        private DateTime ParseStartTime(string timeValue)
        {
            DateTime dateTime = DateTime.Now;
            try
            {
                // No date is given, so a success such as "14:05" gives today at 14:05; AssumeLocal
                // makes the Kind Local.
                dateTime = DateTime.ParseExact(timeValue, "HH:mm", CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal);
            }
            catch (Exception)
            {
                dateTime = DateTime.Now;
            }
            return dateTime;
        }
        private void InitializeStartTimePicker()
        {
        }


        /// <summary>
        /// The category dialog is shown in the right pane, which does not wait for it. When the pane
        /// is closed the list is reloaded so newly added categories appear, and the category selected
        /// in the dialog, else the one chosen before, is chosen in the box.
        /// </summary>
        private void btnCatogory_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            var categoryListPage = new CategoriesListPage();
            // Each click subscribes on a new page instance, so handlers do not pile up on one
            // object.
            categoryListPage.IsVisibleChanged += (s, args) =>
            {
                // Only the change to hidden matters; the event also fires when the page first
                // becomes visible.
                if (categoryListPage.IsVisible) return;
                // Taken before DeserializeCategory, which clears the items and so the selection.
                string chosen = (cbColor.SelectedItem as ColorInfo)?.Name;
                DeserializeCategory();
                // The dialog grid holds FSUIManagement.Dialogs.ColorInfo, a different type from
                // this namespace's ColorInfo, so the two are matched by Name; if both are null,
                // SetCategoryColor does nothing and the "[ None ]" that SetBlank selected stays.
                SetCategoryColor((categoryListPage.CategoriesGrid.SelectedItem as FSUIManagement.Dialogs.ColorInfo)?.Name ?? chosen);
            };
            _movingPage.DialogBorder.Visibility = System.Windows.Visibility.Visible;
            _movingPage.grdBatchViewRightPane.Content = categoryListPage;
        }

        private void ScheduleCheckBox_Click(object sender, System.Windows.RoutedEventArgs e)
        {

            // The schedule page opens only for a valid name; otherwise Validate has already shown
            // the error panel.
            if (Validate())
            {
                // Passing this as the ISchedultTaskAction lets the schedule page call SetScheduled
                // or RemoveScheduled back.
                var schedultTaskPage = new SPScheduleTaskPage(_movingPage, this);

                if (string.IsNullOrEmpty(_movingPage.TaskSettings.TaskName))
                {
                    _movingPage.TaskSettings.TaskName = txtExportTaskName.Text.Trim();
                }
                _movingPage.DialogBorder.Visibility = System.Windows.Visibility.Visible;

                // The empty string is passed as SetContent's second argument.
                _movingPage.SetContent(schedultTaskPage, string.Empty);
            }
        }

        #region ISchedultTaskAction Members

        void ISchedultTaskAction.SetScheduled()
        {
            // Same visual state Load applies to a task that is already scheduled.
            ScheduleCheckBox.Background = Brushes.Orange;
            _movingPage.btnFinish.IsEnabled = false;
        }

        void ISchedultTaskAction.RemoveScheduled()
        {
            var blackConverter = new BrushConverter();
            var brushBlack = (Brush)blackConverter.ConvertFromString("#FF333333");
            ScheduleCheckBox.Background = brushBlack;
            _movingPage.btnFinish.IsEnabled = true;
        }

        #endregion
        private void TaskSettingsPage_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            if (!_isLoaded)
            {
                Load();
                _isLoaded = true;
            }
        }

        #region ColorCategory
        private ComboBox Comboval { get; set; }

        private void cbColor_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            Comboval = sender as ComboBox;
        }

        /// <summary>
        /// Null does nothing, empty calls SetBlank, and otherwise the first item whose Name is
        /// equal is selected; the comparison is ordinal and case-sensitive, so "red" does not match
        /// "Red".
        /// </summary>
        private void SetCategoryColor(string CategoryName)
        {
            if (CategoryName != null)
            {
                if (!string.IsNullOrEmpty(CategoryName))
                {
                    var match = false;
                    foreach (var comboitem in cbColor.Items)
                    {
                        try
                        {
                            if (((ColorInfo)comboitem).Name == CategoryName)
                            {
                                match = true;
                                cbColor.SelectedItem = comboitem;
                                return;
                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsPage", "SetCategoryColor", ex.Message);
                        }

                    }


                    if (!match)
                    {
                        // After a reload "[ None ]" already exists, so SetBlank leaves the current
                        // selection, which DeserializeCategory set to "[ None ]".
                        SetBlank();
                    }
                }
                else
                {
                    SetBlank();
                }


            }
        }
        private void cbColor_DropDownOpened(object sender, EventArgs e)
        {
            // Each opening reloads from CategoryManager; clearing the items drops the previous
            // choice, and "[ None ]" is selected until the user picks again.
            DeserializeCategory();
        }
        #endregion

        private enum MigrationAuthenticationProvidersType
        {
            Default = 0,
            Federated = 1,
            Mixed = 2
        }

    }
    //[Regarding Color Category]
    public class ColorToSolidBrushConverter : System.Windows.Data.IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Casts straight to Color, so the bound value must be a Color, such as
            // ColorInfo.Color; any other value throws InvalidCastException.
            return new System.Windows.Media.SolidColorBrush((Color)value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // One-way only: the swatch brush is never converted back to a Color.
            throw new NotSupportedException();
        }
    }
    /// <summary>
    /// A colour and a display name shown in cbColor; items are matched by Name, "[ None ]" with
    /// white is the fallback entry, and equality is by reference because Equals is not overridden.
    /// </summary>
    public class ColorInfo
    {
        public ColorInfo(Color color, string name)
        {
            _color = color;
            _name = name;
        }

        private Color _color;
        public Color Color
        {
            get { return _color; }
            set { _color = value; }
        }

        private string _name;
        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }
    }
}
