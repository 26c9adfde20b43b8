/*
 * Lets the user name a migration task, describe it, give it a colored category and open
 * scheduling, for either an all-list migration or any other task type. The constructor binds the
 * page to one of the two settings objects held by the NavigationPages host, chosen by task type,
 * and the page's own reads and writes go to that object. On first load the stored values fill the
 * fields, a stored name is locked, the category combo box is rebuilt from CategoryManager as
 * ColorInfo entries plus a blank entry, and the schedule and finish buttons show whether the task
 * is scheduled. Validate checks the name and copies it into the settings; Save then stores the
 * mappings and renaming rules under that name, followed by the task settings. The schedule and
 * categories panels open in the host's right pane, and the schedule page is handed this page
 * through ISchedultTaskAction, whose methods recolor the schedule button. ColorInfo and
 * ColorToSolidBrushConverter supply the combo box entries and their brushes.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Principal;
using System.ServiceModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Xml;
using DockitMigrator;
using FSUIManagement.Dialogs;
using FSUIManagement.NavigatePage;
using FSUIManagement.DocKitMigration.MigrationCommon;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DMS;
using Pelvera.Dockit.AllList;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using QuanoVex;
using System.Windows.Input;
using Pelvera.Dockit.Utilities;

namespace FSUIManagement.Wizard.Pages
{
    using TaskManager = Pelvera.DMS.TaskManager;
    /// <summary>
    /// Interaction logic for TaskSettingsPage.xaml
    /// </summary>
    public partial class TaskSettingsPage : Page, ISchedultTaskAction
    {
        /// <summary>
        /// The wizard host: it supplies the task type, both settings objects, the finish controls
        /// and the right-hand pane that this page's panels are shown in.
        /// </summary>
        NavigationPages _navigationPages;
        /// <summary>
        /// Settings for every task type except all-list migration; it stays null in all-list mode,
        /// which is why GetSelectedItem and cbColor_SelectionChanged test it before the list
        /// settings.
        /// </summary>
        Pelvera.Dockit.Importing.Model.TaskSettings _taskSettings;
        /// <summary>
        /// Settings for all-list migration; the constructor assigns it only in that mode.
        /// </summary>
        Pelvera.Dockit.AllList.Updating.Model.TaskSettings _listTaskSettings;
        /// <summary>
        /// Copied from the schedule settings by InitializeScheduleSettings.
        /// </summary>
        string _userName;
        /// <summary>
        /// Set after the first Load so that later Loaded events, which WPF can raise again when the
        /// page re-enters the visual tree, do not overwrite the user's edits with stored values.
        /// </summary>
        bool _isLoaded;

        public TaskSettingsPage(NavigationPages navigationPages)
        {
            _navigationPages = navigationPages;
            // The two conditions are complements, so exactly one settings field is set and the
            // other stays null.
            if (_navigationPages._taskType != CommonTypes.AllListMigration)
            {
                _taskSettings = navigationPages.TaskSettings;
            }
            else if (_navigationPages._taskType == CommonTypes.AllListMigration)
            {
                _listTaskSettings = _navigationPages.ListTaskSettings;
            }
            // Must run before LoadCategories, because cbColor is created here.
            InitializeComponent();
            
            // These first entries are plain strings. DeserializeCategory, run by Load, clears them
            // and adds ColorInfo objects instead, which is why lookups elsewhere cast each item
            // inside a try.
            LoadCategories();
            // Selects the SetCategory placeholder, the first entry added.
            cbColor.SelectedIndex = 0;
        }
        /// <summary>
        /// Only category names are listed here; the dictionary's color values are not read.
        /// </summary>
        private void LoadCategories()
        {
            Dictionary<string, string> categories = Pelvera.Dockit.AllList.CategoryManager.DeserializeGroups();
            cbColor.Items.Add(CommonTypes.SetCategory);
            foreach (string key in categories.Keys)
            {
                cbColor.Items.Add(key);
            }
        }
        /// <summary>
        /// Shows the first rule that fails in the error panel and returns false. On success it
        /// stores the trimmed name in whichever settings object the task type uses.
        /// </summary>
        public bool Validate()
        {
            TaskManager _taskMgr = new Pelvera.DMS.TaskManager();
            // Every check works on the trimmed text, so "  " counts as blank and " A " is checked
            // and stored as "A".
            if (txtExportTaskName.Text.Trim().Length == 0)
            {
                errorMessagePanel.Visibility = Visibility.Visible;

                ErrorTextBox.Text = FilesecureMigrationResource.ERROR_EXPORTTASKNAME_BLANK;
                return false;
            }
            // A read-only name belongs to a task that was loaded with a name (see Load), so only
            // the blank check applies to it. This keeps the duplicate check from rejecting the
            // task's own name.
            if (txtExportTaskName.IsReadOnly == false)
            {
                if (txtExportTaskName.Text.Trim().Length > 100)
                {
                    errorMessagePanel.Visibility = Visibility.Visible;

                    ErrorTextBox.Text = FilesecureMigrationResource.ERROR_EXPORTTASKNAME_LONG;
                    return false;
                }
                // Exact reserved names are tested before the substring test below so that they get
                // INVALID_TASK_NAME; for example "DKITLOG" gets that message, while "MyDKITLOG"
                // falls through to INVALID_TASK_NAME_EXTENSION.
                if (txtExportTaskName.Text.Trim() == "DKITLOG" || txtExportTaskName.Text.Trim() == "File Secure")
                {
                    errorMessagePanel.Visibility = Visibility.Visible;
                    ErrorTextBox.Text = FilesecureMigrationResource.INVALID_TASK_NAME;
                    return false;
                }

                if (txtExportTaskName.Text.Trim().Contains("DKITLOG"))
                {
                    errorMessagePanel.Visibility = Visibility.Visible;
                    ErrorTextBox.Text = FilesecureMigrationResource.INVALID_TASK_NAME_EXTENSION;
                    return false;
                }

                if (!TaskManager.IsValidFileName(txtExportTaskName.Text.Trim()))
                {
                    errorMessagePanel.Visibility = Visibility.Visible;

                    // The message is built by formatting TaskManager.InvalidFileNameChars into its
                    // placeholder.
                    ErrorTextBox.Text =
                        string.Format(FilesecureMigrationResource.ERROR_EMAILEXPORT_VALID_TASKNAME,
                                      TaskManager.InvalidFileNameChars);
                    return false;
                }
                else if (TaskManager.IsTaskExists(txtExportTaskName.Text.Trim()))
                {
                    // This runs only after the file-name check passes; the message puts the
                    // trimmed name between the PRE and POST resource strings.
                    errorMessagePanel.Visibility = Visibility.Visible;

                    ErrorTextBox.Text = FilesecureMigrationResource.ERROR_TASKNAME_DUPLICATION_PRE +
                                        txtExportTaskName.Text.Trim() +
                                        FilesecureMigrationResource.ERROR_TASKNAME_DUPLICATION_POST;
                    return false;
                }
            }
            // The name is written only after every check passes, so a failed validation leaves the
            // stored name unchanged.
            if (_navigationPages._taskType == CommonTypes.AllListMigration)
            {
                _listTaskSettings.TaskName = txtExportTaskName.Text.Trim();
            }
            else
            {
                _taskSettings.TaskName = txtExportTaskName.Text.Trim();
            }
            return true;
        }
        /// <summary>
        /// Does nothing when the combo box is empty. Otherwise it makes sure the category file
        /// exists, loads it and walks the children of each GroupSection element for one whose text
        /// equals the task name, stopping at the first match, then writes the document back. Any
        /// failure is logged rather than thrown, including a child node that is not an element,
        /// which fails the foreach cast.
        /// </summary>
        private void SerializeGroups()
        {
            if (cbColor.Items.Count > 0)
            {
                try
                {
                    var categoryFilePath = Pelvera.DMS.TaskManager.CategoryFilePath;
                    // A new file gets an empty GroupSections root, so the Load below has a
                    // well-formed document to parse.
                    if (!File.Exists(categoryFilePath))
                    {
                        CreateFile(categoryFilePath);
                    }
                    XmlDocument xmlDocument = new XmlDocument();
                    xmlDocument.Load(categoryFilePath);
                    XmlNodeList sectionGroups = xmlDocument.GetElementsByTagName("GroupSection");
                    if (sectionGroups != null)
                    {
                        var _isExist = false;
                        var index = 0;
                        foreach (XmlElement groupSection in sectionGroups)
                        {
                            foreach (XmlElement group in groupSection.ChildNodes)
                            {
                                if (group.InnerText == _taskSettings.TaskName)
                                {
                                    _isExist = true;
                                    break;
                                }
                            }
                            if (_isExist) break;
                            index++;
                        }
                    }
                    xmlDocument.Save(categoryFilePath);
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.ERROR_MESSAGE_SERIALIZECATEGORIES, ex.Message);
                }
            }
        }
        /// <summary>
        /// Writes an XML declaration and an empty GroupSections root element. Closing the writer
        /// also closes the stream from File.Create, which frees the file for the load that follows
        /// in SerializeGroups.
        /// </summary>
        private void CreateFile(string filePath)
        {
            var file = File.Create(filePath);
            XmlTextWriter xmlWriter = new XmlTextWriter(file, null);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("GroupSections");
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndDocument();
            xmlWriter.Flush();
            xmlWriter.Close();
        }
        /// <summary>
        /// Fills the page from the active settings object. TaskSettingsPage_Loaded calls it once,
        /// on the first load.
        /// </summary>
        public void Load()
        {
            if (_navigationPages._taskType != CommonTypes.AllListMigration)
            {
                txtExportTaskName.Text = _taskSettings.TaskName;
                txtDescription.Text = _taskSettings.Description;
                // Clears any error left from an earlier validation; the all-list branch below
                // leaves the panel as it is.
                errorMessagePanel.Visibility = Visibility.Collapsed;
                ErrorTextBox.Text = "";
                // A task that already has a name is locked against renaming, and Validate then
                // skips the name rules. A new task with an empty name stays editable.
                txtExportTaskName.IsReadOnly = string.IsNullOrEmpty(txtExportTaskName.Text) ? false : true;
                // Rebuilds the category list and selects the entry matching the stored
                // CategoryName, or the blank entry when that name is empty.
                DeserializeCategory();
                // Orange marks a scheduled task, whose finish button is disabled. The
                // ISchedultTaskAction methods at the end apply the same two states later.
                if (_navigationPages.TaskSettings.IsScheduleTask)
                {
                    ScheduleButton.Background = Brushes.Orange;
                    _navigationPages.btnFinishJob.IsEnabled = false;
                }
                else
                {
                    BrushConverter converter = new BrushConverter();
                    // "#FF5A9FBE" is the button's unscheduled color, also used by RemoveScheduled.
                    Brush brush = (Brush)converter.ConvertFromString("#FF5A9FBE");
                    ScheduleButton.Background = brush;
                    _navigationPages.btnFinishJob.IsEnabled = true;
                }
            }
            else if (_navigationPages._taskType == CommonTypes.AllListMigration)
            {
                txtExportTaskName.Text = _listTaskSettings.TaskName;
                txtDescription.Text = _listTaskSettings.Description;
                // Same locking rule as in the other branch.
                txtExportTaskName.IsReadOnly = string.IsNullOrEmpty(txtExportTaskName.Text) ? false : true;

                DeserializeCategory();
                if (_navigationPages.ListTaskSettings.IsScheduleTask)
                {
                    ScheduleButton.Background = Brushes.Orange;
                    _navigationPages.btnFinishJob.IsEnabled = false;
                }
                else
                {
                    BrushConverter converter = new BrushConverter();
                    Brush brush = (Brush)converter.ConvertFromString("#FF5A9FBE");
                    ScheduleButton.Background = brush;
                    _navigationPages.btnFinishJob.IsEnabled = true;
                }

            }


        }


        public void Save()
        {
            try
            {
                // The mappings and the renaming-rules template are saved before the task settings.
                // Any exception in this block is swallowed, so a failure here does not stop the
                // settings below from being saved.
                string taskName = txtExportTaskName.Text.Trim();
                _navigationPages._fsMigrationSettingsPage.permissionMapping.Save(taskName);
                _navigationPages._fsMigrationSettingsPage.domainMapping.Save(taskName);
                _navigationPages._fsMigrationSettingsPage.userMapping.Save(taskName);
                if (_navigationPages.RuleModel == null)
                {
                    // The rules model is created on demand from TaskSettings, with false as its
                    // second argument, before its template is saved.
                    _navigationPages.RuleModel = new RenamingRulesViewModel(_navigationPages.TaskSettings, false);
                }
                _navigationPages.RuleModel.SaveRenamingRulesTemplate(_navigationPages.TaskSettings);
            }
            catch (Exception)
            { }
            if (_navigationPages._taskType != CommonTypes.AllListMigration)
            {
                _taskSettings.TaskName = txtExportTaskName.Text.Trim();
                _taskSettings.Description = txtDescription.Text.Trim();
                _taskSettings.TaskName = txtExportTaskName.Text.Trim();
                // With no ColorInfo selected, as when the stored category was deleted from the
                // category store, the stored name is kept.
                _taskSettings.CategoryName = cbColor.SelectedItem is ColorInfo ? ((ColorInfo)cbColor.SelectedItem).Name : _taskSettings.CategoryName;
                // File share migrations are always saved with the relative-path option, whatever
                // was set earlier.
                if (_taskSettings.TaskType == CommonTypes.FileShareMigration)
                {
                    ((Pelvera.Dockit.Importing.Model.TaskSettings)(_taskSettings)).FileOptions.Option = ExistingFileSettingsOptions.FileRelativePath;
                }

                if (string.IsNullOrEmpty(_taskSettings.Site.DomainUserName))
                {
                    _taskSettings.Site.DomainUserName = Environment.UserDomainName + "\\" + Environment.UserName;
                }
                ((Pelvera.Dockit.Importing.Model.TaskSettings)(_taskSettings)).Save(_taskSettings.IsScheduleTask);

            }

            else if (_navigationPages._taskType == CommonTypes.AllListMigration)
            {
                _listTaskSettings.TaskName = txtExportTaskName.Text.Trim();
                _listTaskSettings.Description = txtDescription.Text.Trim();
                _listTaskSettings.TaskName = txtExportTaskName.Text.Trim();
                _listTaskSettings.CategoryName = cbColor.SelectedItem is ColorInfo ? ((ColorInfo)cbColor.SelectedItem).Name : _listTaskSettings.CategoryName;
                // The type is set on every save, so the stored list task always carries it.
                _listTaskSettings.TaskType = CommonTypes.AllListMigration;

                // Same default as above, applied to the destination site's user context.
                if (string.IsNullOrEmpty(_listTaskSettings.DestinationSite.UserContextName))
                {
                    _listTaskSettings.DestinationSite.UserContextName = Environment.UserDomainName + "\\" + Environment.UserName;
                }
                _listTaskSettings.Save(_listTaskSettings.IsScheduleTask);
            }
        }
        /// <summary>
        /// Null does nothing, and an empty name goes straight to SetBlank. Otherwise the method
        /// selects the first ColorInfo whose Name equals the argument; an entry that is not a
        /// ColorInfo fails the cast, is logged, and the search goes on. With no match SetBlank
        /// runs, and it only adds the blank entry if it is missing and only selects something when
        /// nothing is selected, so an existing selection is kept.
        /// </summary>
        private void SetCategoryColor(string CategoryName)
        {
            if (CategoryName != null)
            {
                if (!string.IsNullOrEmpty(CategoryName))
                {
                    bool _isItemExist = false;
                    foreach (object item in cbColor.Items)
                    {
                        try
                        {
                            if (((ColorInfo)item).Name == CategoryName)
                            {
                                _isItemExist = true;
                                cbColor.SelectedItem = item;
                                return;
                            }
                        }
                        catch (Exception ex)
                        {
                            ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.SET_TASK_COLOR_ERROR, ex.Message);
                        }
                    }
                    if (!_isItemExist)
                    {
                        SetBlank();
                        return;
                    }
                }
                else
                {
                    SetBlank();
                }

            }
        }
        /// <summary>
        /// The error panel is hidden once the name is cleared; typing other text leaves an earlier
        /// message shown.
        /// </summary>
        private void txtExportTaskName_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (string.IsNullOrEmpty(txtExportTaskName.Text.Trim()))
            {
                errorMessagePanel.Visibility = Visibility.Collapsed;
            }
        }
        #region Schedule Task Methods ************************************************************



        private void cmbSelectMonth_Click(object sender, RoutedEventArgs e)
        {
            // The dialog is modal, owned by the main window and kept out of the taskbar.
            // DoDataExchange runs only after ShowDialog returns.
            ScheduleMonthOptionsDialog dlgMonth = new ScheduleMonthOptionsDialog();
            dlgMonth.ShowInTaskbar = false;
            dlgMonth.Owner = Application.Current.MainWindow as MainWindow;
            dlgMonth.ShowDialog();
            dlgMonth.DoDataExchange(true);
        }

        private void nudDay_KeyDown(object sender, KeyEventArgs e)
        {

        }
        /// <summary>
        /// The schedule summary is refreshed whenever the start time picker changes, both here and
        /// on key release below.
        /// </summary>
        private void dtpStartTime_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            DisplayScheduleDescription();
        }

        private void dtpStartTime_KeyUp(object sender, KeyEventArgs e)
        {
            DisplayScheduleDescription();
        }

        private void InitializeDefaultScheduleSettings()
        {
            List<ScheduleTaskAction> actions = new List<ScheduleTaskAction>();
            ScheduleTaskAction taskAction = new ScheduleTaskAction();
            // The runner arguments are the task name wrapped on both sides in
            // TaskManager.ArgumentQuotationMark. This reads _taskSettings, which is set only
            // outside all-list mode.
            taskAction.ScheduleTaskRunnerArguments = TaskManager.ArgumentQuotationMark + _taskSettings.TaskName + TaskManager.ArgumentQuotationMark;

        }


        private void DisplayScheduleDescription()
        {
            try
            {
                // Any exception here is logged instead of reaching the calling event handler,
                // including the null reference raised in all-list mode, where _taskSettings is
                // null.
                if (_taskSettings.ScheduleSettings.Triggers != null)
                {
                    int triggerCount = _taskSettings.ScheduleSettings.Triggers.Count;
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.ERROR_MESSAGE_DISPLAYSCHEDULEDESCRIPTION, ex.Message);
            }
        }


        private void InvalidateScheduleTaskMonthly()
        {

        }

        private void InvalidateScheduleSettings()
        {
            // Invalidating the settings only refreshes the summary.
            DisplayScheduleDescription();

        }

        /// <summary>
        ///  Initializess the schedule settings.
        /// </summary>
        private void InitializeScheduleSettings()
        {
            try
            {
                bool canEnableScheduleOption;
                // An enabled schedule needs an OS major version of at least 6, so an enabled
                // schedule on major version 5 gives false; a disabled schedule is always allowed.
                if (_taskSettings.ScheduleSettings.EnableSchedule == true)
                {
                    canEnableScheduleOption = (Environment.OSVersion.Version.Major >= 6);
                }
                else
                {
                    canEnableScheduleOption = true;
                }

                if (_taskSettings.ScheduleSettings.Triggers != null && _taskSettings.ScheduleSettings.Triggers.Count > 0)
                {
                    // Only the first trigger is examined; any others are left as they are.
                    ScheduleTrigger trigger = _taskSettings.ScheduleSettings.Triggers.FirstOrDefault();

                    if (trigger != null)
                    {
                        DateTime scheduleStartTime = trigger.StartDateTime;


                        // When scheduling is off, canEnableScheduleOption is always true, so the
                        // trigger is marked Reimport exactly when scheduling is off and the task
                        // is a reimport.
                        if (!_taskSettings.ScheduleSettings.EnableSchedule && canEnableScheduleOption != false && _taskSettings.IsTaskReimport == true)
                        {
                            trigger.ScheduleRunType = ScheduleTaskRunType.Reimport;
                        }
                        _userName = _taskSettings.ScheduleSettings.UserName;
                        ScheduleTaskRunType scheduleRunType = trigger.ScheduleRunType;
                    }

                }


            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.SCHEDULE_SETTINGS_INITIALIZE_ERROR, ex.Message);
            }
        }


        /// <summary>
        /// Parses the date time.
        /// </summary>
        /// <param name="dateValue">The date value.</param>
        /// <returns></returns>
        private DateTime ParseDateTime(string dateValue)
        {
            DateTime date = DateTime.Now;
            try
            {
                // Expects a day-month-year date, a 24-hour hour, minutes and an AM/PM designator,
                // read with the current culture because the provider is null. Any failure, null
                // input included, returns the current local time, which callers cannot tell apart
                // from a real value.
                date = DateTime.ParseExact(dateValue, "dd-MM-yyyy HH:mm tt", null);
            }
            catch (Exception)
            {
                date = DateTime.Now;
            }
            return date;
        }

        /// <summary>
        /// Parses the date.
        /// </summary>
        /// <param name="dateValue">The date value.</param>
        /// <returns></returns>
        private DateTime ParseDate(string dateValue)
        {
            DateTime date = DateTime.Now;
            try
            {
                // Expects a two-digit month and day and a four-digit year separated by slashes,
                // read with the invariant culture; any failure returns the current time.
                date = DateTime.ParseExact(dateValue, "MM/dd/yyyy", CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                date = DateTime.Now;
            }
            return date;
        }

        /// <summary>
        /// Parses the start time.
        /// </summary>
        /// <param name="timeValue">The time value.</param>
        /// <returns></returns>
        private DateTime ParseStartTime(string timeValue)
        {
            DateTime time = DateTime.Now;
            try
            {
                // The format holds only a time, so the result carries today's date, and
                // AssumeLocal marks it as local time; any failure returns the current time.
                time = DateTime.ParseExact(timeValue, "HH:mm tt", CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal);
            }
            catch (Exception)
            {
                time = DateTime.Now;
            }
            return time;
        }
        private void InitializeStartTimePicker()
        {
        }

        #endregion

        #region ---------- Deserializes Categories method -----------

        /// <summary>
        /// Refills the combo box with one ColorInfo per stored category, converting each stored
        /// color string with ColorConverter. A category whose color fails to convert is logged and
        /// left out while the rest still load. SetBlank then appends the blank entry and reselects
        /// from the stored CategoryName. Load, the drop-down opening and the categories pane
        /// closing all call this.
        /// </summary>
        void DeserializeCategory()
        {
            try
            {
                // Clearing also drops the selection, which raises SelectionChanged with no
                // ColorInfo selected, so the stored category name is left untouched.
                cbColor.Items.Clear();
                Dictionary<string, string> categories = CategoryManager.DeserializeGroups();
                foreach (KeyValuePair<string, string> group in categories)
                {
                    try
                    {
                        Color thecolor = (Color)ColorConverter.ConvertFromString(group.Value);
                        string category = group.Key;
                        if (!cbColor.Items.Contains(new ColorInfo(thecolor, category)))
                        {
                            cbColor.Items.Add(new ColorInfo(thecolor, category));
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.DESERIALIZE_CATEGORY_COLOR_ERROR, ex.Message);

                    }
                }
                SetBlank();
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.DESERIALIZE_COLORTASKCATEGORY_ERROR, ex.Message);
            }

        }

        /// <summary>
        /// Adds a white entry named CommonTypes.SetCategory at the end of the list only when no
        /// entry already has that name, and only then, if nothing is selected, selects through
        /// GetSelectedItem. If a stored category already has that name, nothing is added and the
        /// selection is left unset. Entries that are not ColorInfo fail the cast and are logged and
        /// skipped.
        /// </summary>
        public void SetBlank()
        {
            ColorInfo blank = new ColorInfo(Colors.White, CommonTypes.SetCategory);
            bool _isItemExist = false;
            foreach (object item in cbColor.Items)
            {
                try
                {
                    if (((ColorInfo)item).Name == CommonTypes.SetCategory)
                    {
                        _isItemExist = true;
                        break;
                    }

                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.SET_BLANK_ERROR, ex.Message);
                }
            }
            if (!_isItemExist)
            {
                cbColor.Items.Add(blank);
                if (cbColor.SelectedItem == null)
                {
                    cbColor.SelectedItem = GetSelectedItem();
                }
            }
        }

        /// <summary>
        /// Selects and returns the first ColorInfo matching the active settings' CategoryName, or
        /// the SetCategory entry when that name is null or empty, and returns null when nothing
        /// matches. For example, with CategoryName "Finance" and entries Finance and SetCategory,
        /// Finance is chosen; with an empty name, the blank entry is chosen. _taskSettings is
        /// checked first, since the constructor sets only one settings field.
        /// </summary>
        private object GetSelectedItem()
        {
            foreach (object entry in cbColor.Items)
            {
                try
                {
                    ColorInfo item = (ColorInfo)entry;
                    if (_taskSettings != null)
                    {
                        if (string.IsNullOrEmpty(_taskSettings.CategoryName) && item.Name == CommonTypes.SetCategory)
                        {
                            cbColor.SelectedItem = item;
                            return cbColor.SelectedItem;
                        }
                        else if (item.Name == _taskSettings.CategoryName)
                        {
                            cbColor.SelectedItem = item;
                            return cbColor.SelectedItem;
                        }
                    }
                    else if (_listTaskSettings != null)
                    {
                        if (string.IsNullOrEmpty(_listTaskSettings.CategoryName) && item.Name == CommonTypes.SetCategory)
                        {
                            cbColor.SelectedItem = item;
                            return cbColor.SelectedItem;
                        }
                        else if (item.Name == _listTaskSettings.CategoryName)
                        {
                            cbColor.SelectedItem = item;
                            return cbColor.SelectedItem;
                        }
                    }


                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(FilesecureMigrationResource.COMPONENT_TASK_SETTINGS_PAGE, FilesecureMigrationResource.SET_TASK_COLOR_ERROR, ex.Message);
                }
            }
            return null;
        }

        /// <summary>
        /// The categories dialog is shown in the right pane, which does not wait for it. When the
        /// pane is closed the list is reloaded so it reflects stored categories, and the category
        /// selected in the dialog, else the one chosen before, is then chosen.
        /// </summary>
        private void btnCatogory_Click(object sender, RoutedEventArgs e)
        {
            CategoriesList dialog = new CategoriesList();
            dialog.IsVisibleChanged += (s, args) =>
            {
                if (dialog.IsVisible) return;
                // The name is read before DeserializeCategory clears the list, because clearing
                // drops the selection.
                string chosen = (cbColor.SelectedItem as ColorInfo)?.Name;
                DeserializeCategory();
                SetCategoryColor((dialog.CategoriesGrid.SelectedItem as Dialogs.ColorInfo)?.Name ?? chosen);
            };
            // Presented like the schedule page: the border is made visible and the dialog becomes
            // the right pane's content.
            _navigationPages.DialogBorder.Visibility = Visibility.Visible;
            _navigationPages.grdBatchViewRightPane.Content = dialog;
        }
        #endregion

        private void ScheduleCheckBox_Click(object sender, RoutedEventArgs e)
        {
            // Validate runs first, so the schedule page opens only with a valid name that is
            // already copied into the active settings. The name is copied again below only if it
            // is still empty, and the page is given this instance, which implements
            // ISchedultTaskAction.
            if (!Validate()) return;

            FSUIManagement.Dialogs.FSScheduleTaskPage dlgSchedule = new FSUIManagement.Dialogs.FSScheduleTaskPage(_navigationPages, this);
            if (_navigationPages._taskType == CommonTypes.AllListMigration)
            {
                if (string.IsNullOrEmpty(_navigationPages.ListTaskSettings.TaskName))
                {
                    _navigationPages.ListTaskSettings.TaskName = txtExportTaskName.Text.Trim();
                }
            }
            else
            {
                if (string.IsNullOrEmpty(_navigationPages.TaskSettings.TaskName))
                {
                    _navigationPages.TaskSettings.TaskName = txtExportTaskName.Text.Trim();
                }
            }

            _navigationPages.DialogBorder.Visibility = Visibility.Visible;
            _navigationPages.grdBatchViewRightPane.Content = dlgSchedule;

        }

        private void TaskSettingsPage_Loaded(object sender, RoutedEventArgs e)
        {
            // Together with _isLoaded, this makes Load run only on the first Loaded event.
            if (!_isLoaded)
            {
                Load();
                _isLoaded = true;
            }
        }

        private void cbColor_DropDownOpened(object sender, EventArgs e)
        {
            // Rebuilding on each opening shows categories added or removed elsewhere. The
            // selection is restored from the stored CategoryName, which cbColor_SelectionChanged
            // keeps current.
            DeserializeCategory();
        }

        private void cbColor_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Copies the selected ColorInfo's name into the active settings. The copy runs once
            // for each stored category, so with no stored categories nothing is copied. The
            // placeholder strings from the constructor are not ColorInfo and are ignored.
            Dictionary<string, string> categories = CategoryManager.DeserializeGroups();

            foreach (KeyValuePair<string, string> group in categories)
            {
                Color thecolor = (Color)ColorConverter.ConvertFromString(group.Value);
                string category = group.Key;
                ColorInfo item = cbColor.SelectedItem as ColorInfo;

                if (item != null)
                {
                    if (_taskSettings != null)
                    {
                        _taskSettings.CategoryName = item.Name;
                    }
                    else if (_listTaskSettings != null)
                    {
                        _listTaskSettings.CategoryName = item.Name;
                    }
                }
            }
        }

        void ISchedultTaskAction.SetScheduled()
        {
            // Marks the task as scheduled: the button turns orange and the host's finish control
            // is disabled.
            ScheduleButton.Background = Brushes.Orange;
            _navigationPages.finish.IsEnabled = false;
        }
        void ISchedultTaskAction.RemoveScheduled()
        {
            // Restores the unscheduled color "#FF5A9FBE" and re-enables the host's finish control.
            BrushConverter converter = new BrushConverter();
            Brush brush = (Brush)converter.ConvertFromString("#FF5A9FBE");
            ScheduleButton.Background = brush;
            _navigationPages.finish.IsEnabled = true;

        }

        private enum MigrationAuthenticationProvidersType
        {
            Default = 0,
            Federated = 1,
            Mixed = 2
        }
    }

    /// <summary>
    /// A one-way binding converter that turns a Color into a new SolidColorBrush. The value must be
    /// a boxed Color, otherwise the cast throws, and null throws as well.
    /// </summary>
    public class ColorToSolidBrushConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return new SolidColorBrush((Color)value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Only one-way bindings can use this converter, since converting back throws.
            throw new NotSupportedException();
        }
    }
    /// <summary>
    /// A combo box entry pairing a category name with its color. It has no Equals override, so two
    /// entries with the same name and color are still different objects, and the lookups in this
    /// page compare Name instead.
    /// </summary>
    public class ColorInfo
    {
        private Color _color;
        private string _name;

        public ColorInfo(Color color, string name)
        {
            _color = color;
            _name = name;
        }

        public System.Windows.Media.Color Color
        {
            get { return _color; }
            set { _color = value; }
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }
    }
}
