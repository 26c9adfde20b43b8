using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using FSUIManagement;
using QuanoVex;
using SPUIManagement.SPUIPage;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// The task page's schedule dialog: when and as whom the job runs. Scheduling marks the task
    /// page as scheduled and completes the wizard, which saves the job with its schedule.
    /// </summary>
    public partial class SPScheduleTaskPage : Page
    {
        private readonly MovingPage _movingPage;
        private readonly ISchedultTaskAction _scheduleAction;

        public SPScheduleTaskPage(MovingPage movingPage, ISchedultTaskAction scheduleAction)
        {
            _movingPage = movingPage;
            _scheduleAction = scheduleAction;
            InitializeComponent();
            foreach (ScheduleTaskRunType runType in new[] { ScheduleTaskRunType.RunOnce, ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunWeekly, ScheduleTaskRunType.RunMonthly })
            {
                cboRunType.Items.Add(runType);
            }
            ScheduleTaskSettings schedule = _movingPage.TaskSettings.ScheduleSettings;
            ScheduleTrigger trigger = schedule.Triggers != null && schedule.Triggers.Count > 0 ? schedule.Triggers[0] : null;
            cboRunType.SelectedItem = trigger != null ? trigger.ScheduleRunType : ScheduleTaskRunType.RunOnce;
            DateTime start = trigger != null && trigger.StartDateTime > DateTime.MinValue ? trigger.StartDateTime : DateTime.Now;
            dtpStartDate.SelectedDate = start.Date;
            txtStartTime.Text = start.ToString("HH:mm", CultureInfo.InvariantCulture);
            txtUserName.Text = string.IsNullOrEmpty(schedule.UserName) ? Environment.UserDomainName + @"\" + Environment.UserName : schedule.UserName;
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            TimeSpan time;
            if (dtpStartDate.SelectedDate == null || !TimeSpan.TryParse(txtStartTime.Text, CultureInfo.InvariantCulture, out time) || string.IsNullOrWhiteSpace(txtUserName.Text))
            {
                ErrorTxtBlk.Text = "Please enter the start date, the start time and the user name.";
                ErrorTxtBlk.Visibility = Visibility.Visible;
                return;
            }
            ScheduleTaskSettings schedule = _movingPage.TaskSettings.ScheduleSettings;
            schedule.EnableSchedule = true;
            schedule.UserName = txtUserName.Text.Trim();
            if (pwdPassword.Password.Length > 0)
            {
                schedule.Password = pwdPassword.Password;
                schedule.HasPasswordChanged = true;
            }
            schedule.Triggers = new List<ScheduleTrigger>
            {
                new ScheduleTrigger
                {
                    ScheduleRunType = (ScheduleTaskRunType)cboRunType.SelectedItem,
                    EnableSchedule = true,
                    DaysInterval = 1,
                    WeeksInterval = 1,
                    // A weekly run keeps the start date's weekday, a monthly one its day in every month.
                    SelectedWeekDays = dtpStartDate.SelectedDate.Value.DayOfWeek.ToString(),
                    DaysOfMonth = dtpStartDate.SelectedDate.Value.Day.ToString(CultureInfo.InvariantCulture),
                    SelectedMonths = string.Join("|", CultureInfo.InvariantCulture.DateTimeFormat.MonthNames, 0, 12),
                    StartDateTime = dtpStartDate.SelectedDate.Value.Date + time
                }
            };
            _movingPage.TaskSettings.IsScheduleTask = true;
            _movingPage.DialogBorder.Visibility = Visibility.Collapsed;
            _scheduleAction.SetScheduled();
            _movingPage.Finish();
        }

        private void btnRemove_Click(object sender, RoutedEventArgs e)
        {
            _movingPage.TaskSettings.ScheduleSettings.EnableSchedule = false;
            _movingPage.TaskSettings.IsScheduleTask = false;
            _movingPage.DialogBorder.Visibility = Visibility.Collapsed;
            _scheduleAction.RemoveScheduled();
        }
    }
}
