using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using FSUIManagement.NavigatePage;
using QuanoVex;

namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// The task page's schedule dialog: when and as whom the job runs, with the month options and
    /// password dialogs. Scheduling marks the task page as scheduled; the job's Save then registers it.
    /// </summary>
    public partial class FSScheduleTaskPage : Page
    {
        private readonly NavigationPages _navigationPages;
        private readonly ISchedultTaskAction _scheduleAction;
        private readonly Pelvera.DMS.TaskBase _task;

        public FSScheduleTaskPage(NavigationPages navigationPages, ISchedultTaskAction scheduleAction)
        {
            _navigationPages = navigationPages;
            _scheduleAction = scheduleAction;
            _task = (Pelvera.DMS.TaskBase)navigationPages.TaskSettings ?? navigationPages.ListTaskSettings;
            InitializeComponent();
            foreach (ScheduleTaskRunType runType in new[] { ScheduleTaskRunType.RunOnce, ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunWeekly, ScheduleTaskRunType.RunMonthly })
            {
                cboRunType.Items.Add(runType);
            }
            ScheduleTaskSettings schedule = _task.ScheduleSettings;
            ScheduleTrigger trigger = schedule.Triggers != null && schedule.Triggers.Count > 0 ? schedule.Triggers[0] : null;
            cboRunType.SelectedItem = trigger != null ? trigger.ScheduleRunType : ScheduleTaskRunType.RunOnce;
            DateTime start = trigger != null && trigger.StartDateTime > DateTime.MinValue ? trigger.StartDateTime : DateTime.Now;
            dtpStartDate.SelectedDate = start.Date;
            txtStartTime.Text = start.ToString("HH:mm", CultureInfo.InvariantCulture);
            txtUserName.Text = string.IsNullOrEmpty(schedule.UserName) ? Environment.UserDomainName + "\\" + Environment.UserName : schedule.UserName;
        }

        private void btnMonthOptions_Click(object sender, RoutedEventArgs e)
        {
            new ScheduleMonthOptionsDialog(_task.ScheduleSettings).ShowDialog();
        }

        private void btnPassword_Click(object sender, RoutedEventArgs e)
        {
            new SchedulePasswordDialog(_task.ScheduleSettings, _navigationPages).ShowDialog();
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            TimeSpan time;
            if (dtpStartDate.SelectedDate == null || !TimeSpan.TryParse(txtStartTime.Text, CultureInfo.InvariantCulture, out time) || string.IsNullOrWhiteSpace(txtUserName.Text))
            {
                ErrorTxtBlk.Visibility = Visibility.Visible;
                return;
            }
            ScheduleTaskSettings schedule = _task.ScheduleSettings;
            schedule.EnableSchedule = true;
            schedule.UserName = txtUserName.Text.Trim();
            ScheduleTrigger trigger = schedule.Triggers != null && schedule.Triggers.Count > 0 ? schedule.Triggers[0] : new ScheduleTrigger { DaysInterval = 1, WeeksInterval = 1 };
            trigger.ScheduleRunType = (ScheduleTaskRunType)cboRunType.SelectedItem;
            trigger.EnableSchedule = true;
            trigger.StartDateTime = dtpStartDate.SelectedDate.Value.Date + time;
            schedule.Triggers = new List<ScheduleTrigger> { trigger };
            _task.IsScheduleTask = true;
            _navigationPages.RemoveContentToBorder();
            _scheduleAction.SetScheduled();
        }

        private void btnRemove_Click(object sender, RoutedEventArgs e)
        {
            _task.ScheduleSettings.EnableSchedule = false;
            _task.IsScheduleTask = false;
            _navigationPages.RemoveContentToBorder();
            _scheduleAction.RemoveScheduled();
        }
    }
}
