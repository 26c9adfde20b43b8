namespace Pelvera.DocKIT.Core.Settings
{
    public partial class ProjectSettings
    {
        /// <summary>
        /// The password a scheduled job runs with, as the schedule's password dialog leaves it for
        /// the schedule screen; kept for the process only, never written with the settings.
        /// </summary>
        public static readonly SchedulePassword Password = new SchedulePassword();

        public class SchedulePassword
        {
            public string Key { get; set; }
        }
    }
}
