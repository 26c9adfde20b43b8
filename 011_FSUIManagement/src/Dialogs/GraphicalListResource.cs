namespace FSUIManagement.Dialogs
{
    /// <summary>Texts of the schedule dialogs.</summary>
    public static class GraphicalListResource
    {

        public static class Lang
        {
            public const string DefaultAllListTemplate = "Default All List Template";
            public const string DefaultAllListTemplateArchive = "Default All List Template Archive";
            public const string PasswordCompareValidation_Message = "Password Compare Validation Message";
            public const string PasswordValidation_Message = "Password Validation Message";
            public const string ScheduledMonth_Apr = "April";
            public const string ScheduledMonth_Aug = "August";
            public const string ScheduledMonth_Dec = "December";
            public const string ScheduledMonth_Feb = "February";
            public const string ScheduledMonth_Jan = "January";
            public const string ScheduledMonth_Jul = "July";
            public const string ScheduledMonth_Jun = "June";
            public const string ScheduledMonth_Mar = "March";
            public const string ScheduledMonth_May = "May";
            public const string ScheduledMonth_Nov = "November";
            public const string ScheduledMonth_Oct = "October";
            public const string ScheduledMonth_Sep = "September";
        }
    }
}
