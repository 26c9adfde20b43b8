namespace Pelvera.DocKIT.Core.Logging
{
    /// <summary>
    /// Texts of the job schedule screen: frequencies, day, week-part and month names in the form
    /// the task scheduler settings read ("|"-separated), formats, messages and log names.
    /// </summary>
    public static class ControlText
    {
        public const string _schedule_daily = "Daily";
        public const string _schedule_weekly = "Weekly";
        public const string _schedule_monthly = "Monthly";
        public const string _schedule_once = "Once";
        public const string _schedule_dont_start = "Do not start";

        public const string _schedule_january = "January";
        public const string _schedule_february = "February";
        public const string _schedule_march = "March";
        public const string _schedule_april = "April";
        public const string _schedule_may = "May";
        public const string _schedule_june = "June";
        public const string _schedule_july = "July";
        public const string _schedule_august = "August";
        public const string _schedule_september = "September";
        public const string _schedule_october = "October";
        public const string _schedule_november = "November";
        public const string _schedule_december = "December";
        public const string _schedule_all_months = "All Months";

        public const string _schedule_sunday = "Sunday";
        public const string _schedule_monday = "Monday";
        public const string _schedule_tuesday = "Tuesday";
        public const string _schedule_wednesday = "Wednesday";
        public const string _schedule_thursday = "Thursday";
        public const string _schedule_friday = "Friday";
        public const string _schedule_saturday = "Saturday";

        public const string _schedule_first = "First";
        public const string _schedule_second = "Second";
        public const string _schedule_third = "Third";
        public const string _schedule_fourth = "Fourth";
        public const string _schedule_last = "Last";

        public const string _schedule_delimiter = "|";
        public const string _schedule_comma = ",";
        public const string _schedule_user_delimiter = "\\";
        public const string _schedule_run_as_user_format = "{0}\\{1}";
        public const string _schedule_time_format = "HH:mm:ss";
        public const string _schedule_date_format = "{0} {1}";

        public const string _schedule_weekday_error = "Please select at least one day of the week.";
        public const string _schedule_month_error = "Please select at least one month.";
        public const string _schedule_startdate_error = "Please select a start date.";
        public const string _schedule_not_submitted = "The schedule was not submitted.";
        public const string _on_schedule_submit_info = "The job has been scheduled.";
        public const string _btn_user_not_validated = "Not validated";
        public const string _title_loadingObject_message = "Loading...";
        public const string _scheduleView_did_not_run_with_administrator_privilages = "Scheduling a job needs the program to run with administrator privileges.";

        public const string _on_data_action = "JobScheduleView";
        public const string _on_data_action_error = "RunSchedule";
        public const string _on_update_data_error = "JobScheduleView";
        public const string _on_check_SPO_error = "ValidateSharePointServices";
        public const string _on_loadschedule_default_values_error = "LoadDefaultValues";
        public const string _on_scheduleFrequency_SelectionChangedValue_error = "ScheduleFrequency_SelectionChanged";
        public const string _on_scheduleSettings_load_error = "LoadScheduleSettings";
        public const string _on_txtv_valid_user_password_click = "JobScheduleView";
        public const string _on_txtv_valid_user_password_click_error = "EnterPassword_Click";
    }
}
