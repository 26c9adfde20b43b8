/*
 * Lets the user run a migration job at once or register it as a scheduled task built from this
 * form. On load it takes the job name from the main page's view model, fills the month, weekday
 * and week-part pickers, and copies any saved ScheduleTaskSettings back into the controls. Save
 * and Run both go through RunSchedule, which either passes the job to CloseProjectAndRun or has
 * SaveTempScheduleSettings rebuild the settings, replaces a same-named task, registers it and
 * saves the project files. The _taskSettings field and the view model's ScheduleTaskSetting
 * usually share one object, and passwords arrive from the dialog through
 * ProjectSettings.Password.Key.
 */
using DockitMigrator;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using QuanoVex;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for JobScheduleView.xaml
    /// </summary>
    public partial class JobScheduleView : UserControl
    {
        #region Public Variables

        /// <summary>
        /// Settings object edited by this view. LoadScheduleDetails points it and the main view
        /// model's ScheduleTaskSetting at one instance, and SaveTempScheduleSettings replaces it
        /// with a freshly built one that it then publishes back to the view model.
        /// </summary>
        public ScheduleTaskSettings _taskSettings = new ScheduleTaskSettings();
        public string _url = "";
        public List<SelectedUser> userCollection = new List<SelectedUser>();
        public List<string> _loadedUrls = new List<string>();
        public string selectedUrl = "";
        public long userID = 0;
        public CancellationTokenSource source;
        public string listTitle = "";
        public string _reportName = "";
        #endregion

        #region Private Variables

        /// <summary>
        /// Holds the last exception message from SaveTempScheduleSettings; it is cleared at the
        /// start of each save.
        /// </summary>
        private string errorMessage = string.Empty;
        /// <summary>
        /// Month picker source. Each key and value is the same display text, so the picker's
        /// selected items arrive as KeyValuePair&lt;string, object&gt; entries whose Key is read
        /// when saving.
        /// </summary>
        Dictionary<string, object> _months = new Dictionary<string, object>();
        private List<string> _weekParts = new List<string>();
        private List<string> _weekDays = new List<string>();
        /// <summary>
        /// Job name from the project settings, trimmed. It serves as the scheduled task name, as
        /// the runner's argument, and as the key for the existence check and the delete.
        /// </summary>
        private string _dcScheduleJobName = string.Empty;

        #endregion

        public JobScheduleView()
        {
            InitializeComponent();
        }

        #region Event Handlers
        /// <summary>
        /// Errors from the dialog are logged rather than shown, so a failed password prompt leaves
        /// the stored password as it was.
        /// </summary>
        private void EnterPassword_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowInputPasswordtWindow();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ControlText._on_txtv_valid_user_password_click, ControlText._on_txtv_valid_user_password_click_error, ex.Message);
            }
        }

        /// <summary>
        /// ShowDialog blocks until the window closes, so the key below is read only after the user
        /// is done. SaveTempScheduleSettings also calls this, and then the password lands on the
        /// freshly built settings object.
        /// </summary>
        private void ShowInputPasswordtWindow()
        {
            SchedulePasswordWindowView schedulePasswordWindowView = new SchedulePasswordWindowView();
            schedulePasswordWindowView.txtPassword.Focus();
            schedulePasswordWindowView.ShowDialog();
            // Whatever the dialog left in ProjectSettings.Password.Key becomes the password,
            // including null if nothing was set. Clearing the key afterwards stops a later prompt
            // from picking up the same value.
            _taskSettings.Password = ProjectSettings.Password.Key;
            ProjectSettings.Password.Key = null;
        }

        private void rdoRunScheduleJobWithSpecificUser_Unchecked(object sender, RoutedEventArgs e)
        {
            // The specific-user controls are enabled and disabled together, so they always share
            // one state driven by this radio button.
            chkUserCollection.IsEnabled = cboUserCollections.IsEnabled = lblSpecficUser.IsEnabled = cboRunasUser.IsEnabled = lblRunasUser.IsEnabled = false;
        }

        private void rdoRunScheduleJobWithSpecificUser_Checked(object sender, RoutedEventArgs e)
        {
            chkUserCollection.IsEnabled = cboUserCollections.IsEnabled = lblSpecficUser.IsEnabled = cboRunasUser.IsEnabled = lblRunasUser.IsEnabled = true;
        }

        private void chkScheduleEnd_Unchecked(object sender, RoutedEventArgs e)
        {
            txbScheduleEnd.IsEnabled = false;
        }

        private void chkScheduleEnd_Checked(object sender, RoutedEventArgs e)
        {
            txbScheduleEnd.IsEnabled = true;
        }

        /// <summary>
        /// Shows the label group for the chosen frequency and hides the others. The start-mode and
        /// daily labels stay visible for every listed choice, and an item that matches none of the
        /// four leaves the visibilities as they were.
        /// </summary>
        private void ScheduleFrequency_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // SelectionChanged can be raised while InitializeComponent is still building the
                // tree, before the named labels are assigned. The check returns only when all four
                // are still null.
                if (lblDailySchedule == null && lblWeekly == null && lblMonthly == null && lblDontStartMode == null)
                    return;

                if (cmbScheduleFrequency.SelectedItem == cboitmDaily)
                {
                    lblDailySchedule.Visibility = Visibility.Visible;
                    lblWeekly.Visibility = Visibility.Collapsed;
                    lblMonthly.Visibility = Visibility.Collapsed;
                    lblDontStartMode.Visibility = lblDaily.Visibility = Visibility.Visible;
                }

                if (cmbScheduleFrequency.SelectedItem == cboitmWeekly)
                {
                    lblDailySchedule.Visibility = Visibility.Collapsed;
                    lblWeekly.Visibility = Visibility.Visible;
                    lblMonthly.Visibility = Visibility.Collapsed;
                    lblDontStartMode.Visibility = lblDaily.Visibility = Visibility.Visible;
                }

                if (cmbScheduleFrequency.SelectedItem == cboitmMonthly)
                {
                    lblMonthly.Visibility = Visibility.Visible;
                    lblDailySchedule.Visibility = Visibility.Collapsed;
                    lblWeekly.Visibility = Visibility.Collapsed;
                    lblDontStartMode.Visibility = lblDaily.Visibility = Visibility.Visible;
                }

                if (cmbScheduleFrequency.SelectedItem == cboitmOnce)
                {
                    lblMonthly.Visibility = Visibility.Collapsed;
                    lblDailySchedule.Visibility = Visibility.Collapsed;
                    lblWeekly.Visibility = Visibility.Collapsed;
                    lblDontStartMode.Visibility = lblDaily.Visibility = Visibility.Visible;
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ControlText._on_update_data_error, ControlText._on_scheduleFrequency_SelectionChangedValue_error, exception.Message);
            }
        }

        /// <summary>
        /// Fills the three recurrence pickers from ControlText strings. It must run before
        /// LoadScheduleSettings, whose SelectedValue and Text assignments only match items that
        /// already exist in these sources.
        /// </summary>
        public void LoadDefaultValues()
        {
            try
            {
                txbScheduleEnd.SelectedDateFormat = DatePickerFormat.Short;
                txbScheduleStart.SelectedDateFormat = DatePickerFormat.Short;
                //Populate Collection
                _months.Add(ControlText._schedule_january, ControlText._schedule_january);
                _months.Add(ControlText._schedule_february, ControlText._schedule_february);
                _months.Add(ControlText._schedule_march, ControlText._schedule_march);
                _months.Add(ControlText._schedule_april, ControlText._schedule_april);
                _months.Add(ControlText._schedule_may, ControlText._schedule_may);
                _months.Add(ControlText._schedule_june, ControlText._schedule_june);
                _months.Add(ControlText._schedule_july, ControlText._schedule_july);
                _months.Add(ControlText._schedule_august, ControlText._schedule_august);
                _months.Add(ControlText._schedule_september, ControlText._schedule_september);
                _months.Add(ControlText._schedule_october, ControlText._schedule_october);
                _months.Add(ControlText._schedule_november, ControlText._schedule_november);
                _months.Add(ControlText._schedule_december, ControlText._schedule_december);
                _months.Add(ControlText._schedule_all_months, ControlText._schedule_all_months);
                // The dictionary has thirteen entries, the last being the all-months choice, which
                // SaveTempScheduleSettings skips rather than expanding. Dictionary.Add throws on a
                // key already present, so a second call on the same instance fails at the first
                // month. The catch below logs that failure, and all three lists keep their earlier
                // contents.
                cboMonths.ItemsSource = _months;
                _weekDays.Add(ControlText._schedule_monday);
                _weekDays.Add(ControlText._schedule_tuesday);
                _weekDays.Add(ControlText._schedule_wednesday);
                _weekDays.Add(ControlText._schedule_thursday);
                _weekDays.Add(ControlText._schedule_friday);
                _weekDays.Add(ControlText._schedule_saturday);
                _weekDays.Add(ControlText._schedule_sunday);
                // Monday is added first, so index 0 is Monday. SaveTempScheduleSettings falls back
                // to index 0 when no weekday is picked.
                cboWeekDays.ItemsSource = _weekDays;
                _weekParts.Add(ControlText._schedule_first);
                _weekParts.Add(ControlText._schedule_second);
                _weekParts.Add(ControlText._schedule_third);
                _weekParts.Add(ControlText._schedule_fourth);
                _weekParts.Add(ControlText._schedule_last);
                // Order matters for the same reason: index 0, the default week part, is the
                // first-week text, and the last entry is the last-week text.
                cboWeekPart.ItemsSource = _weekParts;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ControlText._on_update_data_error, ControlText._on_loadschedule_default_values_error, ex.Message);
            }
        }

        /// <summary>
        /// Load Schedule Settings
        /// To invoke when load schedule view 
        /// </summary>
        /// <param name="_settings"></param>
        public void LoadScheduleSettings(ScheduleTaskSettings _settings)
        {
            try
            {
                // A null argument leaves every control untouched. Only the first trigger is read.
                // With an empty Triggers list, FirstOrDefault returns null and the StartDateTime
                // access below throws; the catch logs it after the user and privilege controls
                // have already been set.
                if (_settings != null)
                {
                    //load user
                    txbRunAsUser.Text = _settings.UserName;
                    if (_settings.RunOnlyWhenUserIsLoggedOn)
                        chkRunOnlyWhenUserLoggedIn.IsChecked = true;
                    else
                        chkRunOnlyWhenUserLoggedIn.IsChecked = false;
                    // The privilege box is restored only while it is enabled, which matches the
                    // save side: it writes RunHighestPrivileges only under the same condition.
                    if (chkSpecificUser.IsEnabled)
                    {
                        if (_settings.RunHighestPrivileges)
                            chkSpecificUser.IsChecked = true;
                        else
                            chkSpecificUser.IsChecked = false;
                    }
                    txbScheduleStart.SelectedDate = Convert.ToDateTime(_settings.Triggers.FirstOrDefault().StartDateTime);
                    ScheduleTrigger objTrigger = _settings.Triggers.FirstOrDefault();
                    ScheduleTaskRunType objtype = objTrigger.ScheduleRunType;
                    // Each run type selects the frequency by index, so cmbScheduleFrequency's
                    // items must stay in the order daily, weekly, monthly, once, don't start. Both
                    // monthly kinds map to index 2 and are told apart by the two radio buttons.
                    switch (objtype)
                    {
                        case ScheduleTaskRunType.RunDaily:
                            nmDailyDays.NumValue = objTrigger.DaysInterval;
                            cmbScheduleFrequency.SelectedIndex = 0;
                            break;
                        case ScheduleTaskRunType.RunWeekly:
                            cmbScheduleFrequency.SelectedIndex = 1;
                            txtRecurWeeek.NumValue = objTrigger.WeeksInterval;
                            // Days are matched by case-insensitive substring search over the saved
                            // text, so the delimiter format does not matter here. Boxes are only
                            // ever checked, never cleared, so boxes already checked stay checked.
                            string weekDays = objTrigger.SelectedWeekDays;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_sunday.ToUpper()))
                                chkSun.IsChecked = true;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_monday.ToUpper()))
                                chkMon.IsChecked = true;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_tuesday.ToUpper()))
                                chkTue.IsChecked = true;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_wednesday.ToUpper()))
                                chkWed.IsChecked = true;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_thursday.ToUpper()))
                                chkThu.IsChecked = true;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_friday.ToUpper()))
                                chkFri.IsChecked = true;
                            if (weekDays.ToUpper().Contains(ControlText._schedule_saturday.ToUpper()))
                                chkSat.IsChecked = true;
                            break;
                        case ScheduleTaskRunType.RunMonthly:
                            cmbScheduleFrequency.SelectedIndex = 2;
                            // Saved months use the schedule delimiter and upper case. They are
                            // turned into a comma-separated lower-case string and assigned to the
                            // picker's Text rather than to its selected items.
                            string month = objTrigger.SelectedMonths.Trim();
                            month = month.Replace(Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter, Pelvera.DocKIT.Core.Logging.ControlText._schedule_comma);
                            cboMonths.Text = month.ToLower();
                            rdoDaysOfMonth.IsChecked = true;
                            rdoNthDayOfMonth.IsChecked = false;
                            // DaysOfMonth is stored as a string, so it is converted back here. A
                            // non-numeric value throws and ends the load in the catch.
                            nmDaysOfMonth.NumValue = System.Convert.ToInt32(objTrigger.DaysOfMonth);
                            break;
                        case ScheduleTaskRunType.RunMonthlyDayOfWeek:
                            cmbScheduleFrequency.SelectedIndex = 2;
                            string monthdow = objTrigger.SelectedMonths.Trim();
                            monthdow = monthdow.Replace(Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter, Pelvera.DocKIT.Core.Logging.ControlText._schedule_comma);
                            cboMonths.Text = monthdow.ToLower();
                            rdoDaysOfMonth.IsChecked = false;
                            rdoNthDayOfMonth.IsChecked = true;
                            // Removing the delimiter from the saved week part and weekday leaves
                            // single entries that can match the picker items by value, since the
                            // save side stores one of each.
                            string selectedWeekPart = objTrigger.SelectedWeekParts.Replace(Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter, string.Empty);
                            string selectedWeekDay = objTrigger.SelectedWeekDays.Replace(Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter, string.Empty);
                            cboWeekPart.SelectedValue = selectedWeekPart;
                            cboWeekDays.SelectedValue = selectedWeekDay;
                            break;
                        case ScheduleTaskRunType.RunOnce:
                            cmbScheduleFrequency.SelectedIndex = 3;
                            break;
                        case ScheduleTaskRunType.DONTSTART:
                            cmbScheduleFrequency.SelectedIndex = 4;
                            break;
                    }
                    // DisplayDate makes the calendar open on the saved month. The same timestamp
                    // feeds the time picker, whose time of day is later combined with the start
                    // date when saving.
                    txbScheduleStart.DisplayDate = Convert.ToDateTime(_settings.Triggers.FirstOrDefault().StartDateTime);
                    dtpRecurDailyTime.Value = Convert.ToDateTime(_settings.Triggers.FirstOrDefault().StartDateTime);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ControlText._on_update_data_error, ControlText._on_scheduleSettings_load_error, ex.Message);
            }
        }

        /// <summary>
        /// Save schedule settings check
        /// to update in jobscheduleview itself for saving
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        public bool SaveTempScheduleSettings(ref string errorMessage)
        {
            // Builds a new ScheduleTaskSettings from the form, keeping only the password from the
            // previous one, and publishes it to the main view model. Early returns of false for a
            // missing password, weekday, month list or start date leave the view model untouched.
            // A month list that is merely empty shows an error but still publishes the settings
            // and returns false. Any exception lands in the catch, which returns false without
            // publishing.
            MainPage mainWindow = (((MainWindow)System.Windows.Application.Current.MainWindow).pnlMigration.Content as MainPage);
            bool validateOk = true;
            try
            {
                #region scheduling
                this.errorMessage = string.Empty;
                if (_taskSettings != null)
                {
                    // The password is carried across the rebuild because the new object starts
                    // without one. It is used only when the task may run while the user is logged
                    // off.
                    string password = _taskSettings.Password;
                    _taskSettings = null;
                    _taskSettings = new ScheduleTaskSettings();
                    if (!(chkRunOnlyWhenUserLoggedIn.IsChecked.Value))
                    {
                        _taskSettings.Password = password;
                        // An empty local password falls back to the one already published on the
                        // view model, so a second save does not prompt again.
                        if (string.IsNullOrWhiteSpace(_taskSettings.Password) && mainWindow._mainViewModel.ScheduleTaskSetting != null && !string.IsNullOrWhiteSpace(mainWindow._mainViewModel.ScheduleTaskSetting.Password))
                            _taskSettings.Password = mainWindow._mainViewModel.ScheduleTaskSetting.Password;
                        // A password counts as missing when it is null, blank, or equal to the
                        // not-validated button text. In that case the password dialog is shown,
                        // and the check below decides whether the user supplied one.
                        if (_taskSettings.Password == null || _taskSettings.Password.Trim() == ControlText._btn_user_not_validated || _taskSettings.Password.Trim().Equals(string.Empty))
                        {
                            validateOk = false;
                            ShowInputPasswordtWindow();
                            validateOk = true;
                        }
                        else
                        {
                            validateOk = true;
                        }
                        // If the password is still missing after the dialog, the save is refused;
                        // returning here skips publishing to the view model.
                        if (_taskSettings.Password == null || _taskSettings.Password.Trim() == ControlText._btn_user_not_validated || _taskSettings.Password.Trim().Equals(string.Empty))
                            return validateOk = false;
                    }
                    // When the task only runs while the user is logged on, no credentials are
                    // stored. The run-as name below is still copied if the box has text.
                    if (chkRunOnlyWhenUserLoggedIn.IsChecked.Value)
                    {
                        _taskSettings.UserName = null;
                        _taskSettings.Password = null;
                    }
                    if (!string.IsNullOrEmpty(txbRunAsUser.Text))
                    {
                        _taskSettings.UserName = txbRunAsUser.Text;
                    }
                    _taskSettings.EnableSchedule = true;
                    //get temp schedule name
                    validateOk = true;
                    // The task carries the job name. Its single action runs the schedule runner
                    // file found beside the running executable, passing the job name through
                    // StringFormat.DoubleQuotes as the argument.
                    _taskSettings.ScheduleTaskName = _dcScheduleJobName;
                    string destinationPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName), ProjectSettings.SCHEDULE_RUNNER_FILE_NAME);
                    List<ScheduleTaskAction> actions = new List<ScheduleTaskAction>();
                    ScheduleTaskAction action = new ScheduleTaskAction();
                    action.ScheduleTaskRunnerAbsolutePath = destinationPath;
                    action.ScheduleTaskRunnerArguments = Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(_dcScheduleJobName);
                    actions.Add(action);
                    _taskSettings.Actions = actions;
                    if (chkRunOnlyWhenUserLoggedIn.IsChecked.Value)
                    {
                        _taskSettings.RunOnlyWhenUserIsLoggedOn = true;
                    }
                    else
                    {
                        _taskSettings.RunOnlyWhenUserIsLoggedOn = false;
                    }
                    // RunHighestPrivileges is written only while the box is enabled; otherwise the
                    // new object's default stays.
                    if (chkSpecificUser.IsEnabled)
                    {
                        if (chkSpecificUser.IsChecked.Value)
                        {
                            _taskSettings.RunHighestPrivileges = true;
                        }
                        else
                        {
                            _taskSettings.RunHighestPrivileges = false;
                        }
                    }

                    ScheduleTrigger trigger = new ScheduleTrigger();
                    trigger.EnableSchedule = true;
                    // The run type is chosen by the combo's display text, which must equal one of
                    // the ControlText constants. Text that matches none leaves the run type unset
                    // by this switch.
                    switch (cmbScheduleFrequency.Text)
                    {
                        case Pelvera.DocKIT.Core.Logging.ControlText._schedule_daily:
                            trigger.ScheduleRunType = ScheduleTaskRunType.RunDaily;
                            // The day interval is read from a TextBox, the first child of the
                            // numeric control's Grid, rather than from NumValue. Empty or
                            // non-integer text makes Convert.ToInt32 throw, and the catch turns
                            // that into a false return.
                            TextBox nmDays = (nmDailyDays.Content as Grid).Children[0] as TextBox;
                            trigger.DaysInterval = Convert.ToInt32(nmDays.Text);
                            break;
                        case Pelvera.DocKIT.Core.Logging.ControlText._schedule_weekly:
                            trigger.ScheduleRunType = ScheduleTaskRunType.RunWeekly;
                            var control = (nmDailyDays.Content as Grid).Children[0];
                            // A zero week interval is raised to 1 and written back to the control,
                            // so the form shows the value that is saved.
                            if (txtRecurWeeek.NumValue == 0)
                            {
                                txtRecurWeeek.NumValue = 1;
                            }
                            trigger.WeeksInterval = Convert.ToInt32(txtRecurWeeek.NumValue);
                            string selectedWeekDays = string.Empty;
                            // Checked days are joined in Sunday-to-Saturday order, with the
                            // delimiter placed only between entries. With Sunday and Wednesday
                            // checked, the result is the Sunday text, the delimiter, then the
                            // Wednesday text, upper-cased before storing. No boxes checked gives
                            // an empty string and the error below.
                            selectedWeekDays += (chkSun.IsChecked == true ? ControlText._schedule_sunday : "");
                            selectedWeekDays += (chkMon.IsChecked == true ? (selectedWeekDays != string.Empty ? Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter : "") + ControlText._schedule_monday : "");
                            selectedWeekDays += (chkTue.IsChecked == true ? (selectedWeekDays != string.Empty ? Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter : "") + ControlText._schedule_tuesday : "");
                            selectedWeekDays += (chkWed.IsChecked == true ? (selectedWeekDays != string.Empty ? Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter : "") + ControlText._schedule_wednesday : "");
                            selectedWeekDays += (chkThu.IsChecked == true ? (selectedWeekDays != string.Empty ? Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter : "") + ControlText._schedule_thursday : "");
                            selectedWeekDays += (chkFri.IsChecked == true ? (selectedWeekDays != string.Empty ? Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter : "") + ControlText._schedule_friday : "");
                            selectedWeekDays += (chkSat.IsChecked == true ? (selectedWeekDays != string.Empty ? Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter : "") + ControlText._schedule_saturday : "");
                            if (string.IsNullOrWhiteSpace(selectedWeekDays))
                            {
                                lblError.Text = ControlText._schedule_weekday_error;
                                validateOk = false;
                                return false;
                            }
                            else
                                trigger.SelectedWeekDays = selectedWeekDays.ToUpper();
                            break;
                        case Pelvera.DocKIT.Core.Logging.ControlText._schedule_monthly:
                            // In day-of-month mode, the trigger stores one day number plus the
                            // chosen months.
                            if (rdoDaysOfMonth.IsChecked == true)
                            {
                                trigger.ScheduleRunType = ScheduleTaskRunType.RunMonthly;
                                var mycontrol = (nmDailyDays.Content as System.Windows.Controls.Grid).Children[0];
                                // Zero is raised to 1 as with the week interval, and the number is
                                // stored as text.
                                if (nmDaysOfMonth.NumValue == 0)
                                {
                                    nmDaysOfMonth.NumValue = 1;
                                }
                                trigger.DaysOfMonth = nmDaysOfMonth.NumValue + "";
                                string myselectedmonths = "";
                                int count = 0;
                                // A null selection list returns at once. An empty list only sets
                                // the error and carries on, so the method returns false after
                                // publishing settings with no months.
                                if (cboMonths.SelectedItems == null)
                                {
                                    lblError.Text = ControlText._schedule_month_error;
                                    validateOk = false;
                                    return false;
                                }
                                else if(cboMonths.SelectedItems.Count == 0)
                                {
                                    lblError.Text = ControlText._schedule_month_error;
                                    validateOk = false;
                                }
                                else
                                {
                                    var totalCount = cboMonths.SelectedItems.Count;
                                    // totalCount includes the all-months entry, which is skipped
                                    // rather than expanded. With January, March and May picked,
                                    // the keys are appended in the order the picker returns them,
                                    // with a delimiter after the first two and none after the
                                    // last. The result is then upper-cased.
                                    foreach (KeyValuePair<string, object> month in cboMonths.SelectedItems)
                                    {
                                        count++;
                                        if (!string.Equals(month.Key, Pelvera.DocKIT.Core.Logging.ControlText._schedule_all_months, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (totalCount == count)
                                            {
                                                myselectedmonths += month.Key;
                                            }
                                            else
                                            {
                                                myselectedmonths += month.Key + Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter;
                                            }
                                        }
                                        myselectedmonths = myselectedmonths.ToUpper();
                                    }
                                }
                                trigger.SelectedMonths = myselectedmonths;
                            }
                            else
                            {
                                // In nth-weekday mode, the months are collected as above, then one
                                // week part and one weekday. A null selection returns false
                                // without touching validateOk, and an empty list shows the error
                                // but still builds the trigger.
                                string myselectedmonths = "";
                                int count = 0;
                                if (cboMonths.SelectedItems == null)
                                {
                                    lblError.Text = ControlText._schedule_month_error;
                                    return false;
                                }
                                else
                                {
                                    var totalCount = cboMonths.SelectedItems.Count;
                                    if (totalCount == 0)
                                    {
                                        lblError.Text = ControlText._schedule_month_error;
                                        validateOk = false;
                                    }

                                    foreach (KeyValuePair<string, object> month in cboMonths.SelectedItems)
                                    {
                                        count++;
                                        if (!string.Equals(month.Key, Pelvera.DocKIT.Core.Logging.ControlText._schedule_all_months, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (totalCount == count)
                                            {
                                                myselectedmonths += month.Key;
                                            }
                                            else
                                            {
                                                myselectedmonths += month.Key + Pelvera.DocKIT.Core.Logging.ControlText._schedule_delimiter;
                                            }
                                        }
                                        myselectedmonths = myselectedmonths.ToUpper();
                                    }
                                }
                                trigger.SelectedMonths = myselectedmonths;
                                trigger.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek;
                                // With nothing picked, the first entry of each list is selected
                                // and saved, so the form and the stored trigger agree. Per
                                // LoadDefaultValues, these are the first-week and Monday texts.
                                if (cboWeekPart.SelectedValue == null)
                                {
                                    cboWeekPart.SelectedIndex = 0;
                                }
                                if (cboWeekDays.SelectedValue == null)
                                {
                                    cboWeekDays.SelectedIndex = 0;
                                }
                                trigger.SelectedWeekParts = cboWeekPart.SelectedValue.ToString();
                                trigger.SelectedWeekDays = cboWeekDays.SelectedValue.ToString();
                            }
                            break;
                        case Pelvera.DocKIT.Core.Logging.ControlText._schedule_once:
                            trigger.ScheduleRunType = ScheduleTaskRunType.RunOnce;
                            trigger.StartDateTime = (!txbScheduleStart.SelectedDate.HasValue) ? DateTime.Now : Convert.ToDateTime(txbScheduleStart.SelectedDate.ToString());
                            break;
                        case Pelvera.DocKIT.Core.Logging.ControlText._schedule_dont_start:
                            trigger.ScheduleRunType = ScheduleTaskRunType.DONTSTART;
                            break;
                    }
                    // Indexes 0 to 3 are daily, weekly, monthly and once; index 4, don't start,
                    // needs no start time. For the others, a missing date marks the picker red and
                    // refuses the save before the view model is touched.
                    switch (cmbScheduleFrequency.SelectedIndex)
                    {
                        case 0:
                        case 1:
                        case 2:
                        case 3:
                            if (txbScheduleStart.SelectedDate.HasValue)
                            {
                                DateTime dtstartdate = txbScheduleStart.SelectedDate.Value;
                            }
                            else
                            {
                                lblError.Text = ControlText._schedule_startdate_error;
                                txbScheduleStart.BorderBrush = Brushes.Red;
                                txbScheduleStart.BorderThickness = new Thickness(1);
                                validateOk = false;
                                return false;
                            }
                            // The start moment joins the date part of the start picker with the
                            // time of day from the time picker. Both are formatted into one string
                            // with the ControlText formats and parsed back. A time picker with no
                            // value throws on .Value, which the catch turns into false.
                            DateTime dtstart = txbScheduleStart.SelectedDate.Value.Date;
                            string dttime = dtpRecurDailyTime.Value.Value.ToString(Pelvera.DocKIT.Core.Logging.ControlText._schedule_time_format);
                            DateTime startDateTime = Convert.ToDateTime(string.Format(Pelvera.DocKIT.Core.Logging.ControlText._schedule_date_format, dtstart.ToShortDateString(), dttime));
                            trigger.StartDateTime = startDateTime;
                            break;
                    }
                    // LoadScheduleSettings reads back only the first trigger, so one trigger per
                    // save is all the form round-trips.
                    if (_taskSettings.Triggers == null)
                        _taskSettings.Triggers = new List<ScheduleTrigger>();
                    _taskSettings.Triggers.Add(trigger);
                }

                #endregion scheduling

                // Publishing marks the job as scheduled on the main view model and, when present,
                // on the schedule view model. These flags are set whenever this point is reached,
                // including when validateOk is false.
                mainWindow._mainViewModel.ScheduleTaskSetting = null;
                mainWindow._mainViewModel.ScheduleTaskSetting = _taskSettings;
                mainWindow._mainViewModel.IsScheduled = true;
                if (mainWindow._mainViewModel.ScheduleViewModel != null)
                {
                    mainWindow._mainViewModel.ScheduleViewModel.IsScheduled = true;
                }
                return validateOk;
            }
            catch (Exception ex)
            {
                // The message goes both to the caller through ref and to the field. Nothing is
                // published to the view model on this path.
                errorMessage = ex.Message;
                this.errorMessage = errorMessage;
                validateOk = false;
                return validateOk;
            }
        }
        #endregion

        /// <summary>
        /// Save and Run share RunSchedule. The flag matters only when scheduling is unchecked,
        /// where it is passed on to CloseProjectAndRun.
        /// </summary>
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            RunSchedule(false);
        }

        private void btnRun_Click(object sender, RoutedEventArgs e)
        {
            RunSchedule(true);
        }

        /// <summary>
        /// Runs the job at once, or saves it as a scheduled task when scheduling is checked.
        /// </summary>
        /// <param name="canRun"></param>
        private async void RunSchedule(bool canRun)
        {
            // As an async void method it has no caller to receive an exception, so failures are
            // caught and logged here. The Run button is disabled for the whole call and re-enabled
            // in finally, which also runs after the early return when registration fails.
            MainPage mainWindow = (((MainWindow)System.Windows.Application.Current.MainWindow).pnlMigration.Content as MainPage);
            try
            {
                btnRun.IsEnabled = false;
                mainWindow._mainViewModel.IsExpired = false;
                FileProperties.CheckLicenseDetails();

                // A new job that still holds a validation lock has it released, and the job is
                // then marked as no longer new, so the release happens only on the first run or
                // save.
                if (mainWindow._mainViewModel.IsNewJob && mainWindow._mainViewModel._settings.IsValidationLocked)
                    mainWindow._mainViewModel._settings.ReleaseValidation();
                mainWindow._mainViewModel.IsNewJob = false;

                // For list-update jobs, the loading message is set and there is a one-second
                // pause. AssignData then copies the granted user contexts from the explorer before
                // the permission revoke.
                if (mainWindow._mainViewModel._settings.MigrationJobType == JobType.UPDATE_LIST)
                {
                    await Task.Run(() => { mainWindow._mainViewModel.LoadingMsg = ControlText._title_loadingObject_message; });
                    await Task.Delay(1000);
                    await AssignData(mainWindow._mainViewModel);
                }
                // Without scheduling, canRun becomes CloseProjectAndRun's second argument, and the
                // menu returns to its first item.
                if (chkScheduled.IsChecked == false)
                {
                    if (canRun)
                    {
                        mainWindow._mainViewModel.CloseProjectAndRun(false, true);
                    }
                    else
                    {
                        mainWindow._mainViewModel.CloseProjectAndRun(false, false);
                    }
                    mainWindow.mnuMigrationItem.SelectedIndex = 0;
                }
                else if (chkScheduled.IsChecked == true)
                {
                    string temp = string.Empty;
                    // The existence check runs before SaveTempScheduleSettings, which replaces
                    // _taskSettings. IsTaskAvaialable also creates a settings object if the field
                    // is null.
                    var isTaskExists = await IsTaskAvaialable(_dcScheduleJobName);
                    // If the settings are rejected, nothing else is saved, the existing task stays,
                    // a "not submitted" message is shown, and the view stays open.
                    if (SaveTempScheduleSettings(ref temp))
                    {
                        // An existing task with the same job name is deleted once the new settings
                        // are accepted, so saving replaces the old schedule instead of adding a
                        // duplicate.
                        if (isTaskExists)
                        {
                            _taskSettings.DeleteTask(_dcScheduleJobName);
                        }
                        string xmlContext = string.Empty;
                        // The task is registered with the scheduler first. The project, mappings
                        // and renaming rules are then saved, and the schedule details file is
                        // written into the project folder. A task the scheduler refuses (a wrong
                        // password, say) saves nothing else and is shown as not submitted.
                        if (!_taskSettings.SaveSettings(ref xmlContext))
                        {
                            mainWindow._mainViewModel.PopMessage = ControlText._schedule_not_submitted;
                            mainWindow._mainViewModel.DisplayPopupMessage();
                            return;
                        }
                        // The schedule details file lands in the project folder under the same
                        // name SaveXMLSettings uses, so both write the same file for a given
                        // folder.
                        var scheduleSettingsPath = System.IO.Path.Combine(mainWindow._mainViewModel._settings.ProjectFolder, ProjectSettings.SCHEDULE_DETAIL_FILE_NAME);
                        await mainWindow._mainViewModel.SaveProject();
                        await mainWindow._mainViewModel.SaveMappedColumnsAsync();
                        await mainWindow._mainViewModel.SaveRenamingRules();
                        _taskSettings.SaveTaskSettingsToXMLFile(scheduleSettingsPath);
                        mainWindow._mainViewModel.PopMessage = ControlText._on_schedule_submit_info;
                        mainWindow._mainViewModel.DisplayPopupMessage();
                        // After a successful submit, the project is closed with both flags false,
                        // as Save does when unscheduled, and the view returns to the first menu
                        // item.
                        mainWindow._mainViewModel.CloseProjectAndRun(false, false);
                        mainWindow.mnuMigrationItem.SelectedIndex = 0;
                    }
                    else
                    {
                        mainWindow._mainViewModel.PopMessage = ControlText._schedule_not_submitted;
                        mainWindow._mainViewModel.DisplayPopupMessage();
                        btnRun.IsEnabled = true;
                    }
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ControlText._on_data_action, ControlText._on_data_action_error, ex.Message);
            }
            finally
            {
                // Clearing LoadingMsg here also removes the message set for list-update jobs,
                // whichever path was taken.
                mainWindow._mainViewModel.LoadingMsg = string.Empty;
                btnRun.IsEnabled = true;
            }
        }

        /// <summary>
        /// Runs on a pool thread, while the UI work is marshalled to the application dispatcher
        /// because the explorer panel and list are WPF elements owned by the UI thread. Awaiting
        /// the BeginInvoke operation makes the user-context copy finish before
        /// RevokePersonalSitePermissionAsync starts. A null view model completes with nothing done.
        /// </summary>
        private Task AssignData(Pelvera.DocKIT.UX.ViewModel.MainViewModel mainViewModel)
        {
            return Task.Run(async () =>
            {
                if (mainViewModel != null)
                {
                    await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        // The explorer is taken as the first child of the explorer panel. When it
                        // is not a SharePointExplorer, or its list has another DataContext, the
                        // user contexts are left as they were.
                        SharePointExplorer explorer = mainViewModel.ExplorerView.pnlExplorer.Children[0] as SharePointExplorer;
                        if (explorer != null)
                        {
                            SharePointExplorerListViewModel listViewModel = explorer.lstExplorerItems.DataContext as SharePointExplorerListViewModel;
                            if (listViewModel != null)
                            {
                                mainViewModel._userContextItems = listViewModel._sharePointExplorerViewModel._spContextContainer._grantedUserContexts;
                            }
                        }
                    }));
                    await mainViewModel.RevokePersonalSitePermissionAsync();
                }
            });
        }

        /// <summary>
        /// Writes the current settings to the schedule details file inside the given folder, the
        /// same file name RunSchedule writes after a successful submit.
        /// </summary>
        public void SaveXMLSettings(string path)
        {
            string scheduleSettingsPath = System.IO.Path.Combine(path, ProjectSettings.SCHEDULE_DETAIL_FILE_NAME);
            _taskSettings.SaveTaskSettingsToXMLFile(scheduleSettingsPath);
        }

        /// <summary>
        /// Runs on each Loaded event, so leaving and returning to the view reloads the schedule and
        /// calls LoadDefaultValues again.
        /// </summary>
        private void JobScheduleView_Loaded(object sender, RoutedEventArgs e)
        {
            lblError.Text = string.Empty;
            LoadScheduleDetails();
        }

        /// <summary>
        /// Returns true only when the current Windows identity is in the built-in Administrators
        /// role. Under UAC, a process that is not elevated reports false.
        /// </summary>
        private bool IsAdministrator()
        {
            return new System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator);
        }

        /// <summary>
        /// Picks one of three sources for the form. It uses saved settings already on the view
        /// model if there are any. Otherwise, if a task with the job name exists and the scheduled
        /// box is checked, it uses an empty settings object with the form in scheduled mode;
        /// failing that, an empty settings object. In the last two cases the field and the view
        /// model share the new object. Any exception is swallowed without logging.
        /// </summary>
        private void LoadScheduleDetails()
        {
            try
            {
                MainPage mainWindow = (((MainWindow)System.Windows.Application.Current.MainWindow).pnlMigration.Content as MainPage);
                _dcScheduleJobName = mainWindow._mainViewModel._settings.Name.Trim();
                LoadDefaultValues();
                if (mainWindow._mainViewModel.ScheduleTaskSetting != null)
                {
                    if (mainWindow._mainViewModel.ScheduleTaskSetting.Triggers != null)
                    {
                        // Saved triggers hide the Run button, so the user can only save. The
                        // scheduled box is ticked only if the view model still marks the job as
                        // scheduled.
                        if (mainWindow._mainViewModel.IsScheduled)
                            chkScheduled.IsChecked = true;
                        btnRun.Visibility = Visibility.Collapsed;
                    }
                    LoadScheduleSettings(mainWindow._mainViewModel.ScheduleTaskSetting);
                }
                else if (_taskSettings.IsTaskExists(_dcScheduleJobName) && chkScheduled.IsChecked.Value)
                {
                    btnRun.Visibility = Visibility.Collapsed;
                    mainWindow._mainViewModel.ScheduleTaskSetting = _taskSettings = null;
                    mainWindow._mainViewModel.ScheduleTaskSetting = new ScheduleTaskSettings();
                    _taskSettings = mainWindow._mainViewModel.ScheduleTaskSetting;
                    chkScheduled.IsChecked = true;
                }
                else
                {
                    mainWindow._mainViewModel.ScheduleTaskSetting = _taskSettings = null;
                    mainWindow._mainViewModel.ScheduleTaskSetting = new ScheduleTaskSettings();
                    _taskSettings = mainWindow._mainViewModel.ScheduleTaskSetting;
                }
                // Runs last, so the run-as box always shows the current domain and user in the
                // ControlText format, replacing the name LoadScheduleSettings copied from the
                // saved settings.
                txbRunAsUser.Text = string.Format(ControlText._schedule_run_as_user_format, Environment.UserDomainName, Environment.UserName);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        ///  To check Tasks already Exists
        /// </summary>
        /// <param name="taskName"></param>
        /// <returns></returns>
        public Task<bool> IsTaskAvaialable(string taskName)
        {
            // The lookup is synchronous and its result is wrapped with Task.FromResult. An
            // exception is logged and false is returned, so a failed lookup looks the same as no
            // existing task.
            bool isTaskExists = false;
            try
            {
                if (_taskSettings == null)
                {
                    _taskSettings = new ScheduleTaskSettings();
                }
                isTaskExists = _taskSettings.IsTaskExists(taskName);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "", "", ex.Message);
            }
            return Task.FromResult(isTaskExists);
        }

        private void NewChkSpecificWindowAuthentication_Checked(object sender, RoutedEventArgs e)
        {

        }

        private void NewChkSpecificWindowAuthentication_Unchecked(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// Toggles scheduled mode. Checking fills the run-as box, expands and enables the schedule
        /// settings, marks both view models as scheduled and hides Run. Unchecking reverses the
        /// flags and shows Run, but leaves the expander and the run-as text as they were.
        /// </summary>
        private void ChkValidateSharePointServices_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SharePointOnlineItemsViewModel._isDirty = true;
                var chkbox = sender as System.Windows.Controls.CheckBox;
                MainPage mainWindow = (((MainWindow)System.Windows.Application.Current.MainWindow).pnlMigration.Content as MainPage);
                if (chkbox.IsChecked.Value)
                {
                    // This joins the names with the user delimiter, whereas LoadScheduleDetails
                    // uses the run-as format string. Both start from the current domain and user
                    // names.
                    txbRunAsUser.Text = Environment.UserDomainName + ControlText._schedule_user_delimiter + Environment.UserName;
                    expScheduleConfiguration.IsExpanded = true;
                    grdScheduleSetting.IsEnabled = true;
                    mainWindow._mainViewModel.IsScheduled = true;
                    mainWindow._mainViewModel.ScheduleViewModel.IsScheduled = true;
                    btnRun.Visibility = Visibility.Collapsed;
                }
                else
                {
                    btnRun.Visibility = Visibility.Visible;
                    mainWindow._mainViewModel.IsScheduled = false;
                    mainWindow._mainViewModel.ScheduleViewModel.IsScheduled = false;
                    grdScheduleSetting.IsEnabled = false;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ControlText._on_data_action, ControlText._on_check_SPO_error, ex.Message);
            }
        }

        /// <summary>
        /// Restores the start picker's border after a failed save painted it red.
        /// </summary>
        private void cboWeekPart_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            txbScheduleStart.BorderBrush = Brushes.LightGray;
        }

        private void chkRunOnlyWhenUserLoggedIn_Click(object sender, RoutedEventArgs e)
        {
            SharePointOnlineItemsViewModel._isDirty = true;
        }

        /// <summary>
        /// When the process is not elevated, ticking the box only shows a warning. The box stays
        /// checked, and SaveTempScheduleSettings still reads it into RunHighestPrivileges.
        /// </summary>
        private void chkSpecificUser_Click(object sender, RoutedEventArgs e)
        {
            SharePointOnlineItemsViewModel._isDirty = true;
            try
            {
                lblError.Text = string.Empty;
                if (!IsAdministrator())
                {
                    if (chkSpecificUser.IsChecked.Value)
                        SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(ControlText._scheduleView_did_not_run_with_administrator_privilages);
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ControlText._on_data_action, ControlText._on_data_action_error, ex.Message);
            }
        }
    }
}
