namespace Pelvera.DocKIT.Core.Properties
{
    public partial class Resources
    {
        // The OneDrive to OneDrive page's log texts and the names of its user type buttons.
        public const string OneDriveMigrationLogAreaName = "OneDrive migration";
        public const string StartMigrationFailedMessage = "The migration could not be started.";
        public const string SourceCurrentUserRadioButtonName = "agbdI";
        public const string SourceMultipleUsersRadioButtonName = "iKzLr";
        public const string TargetCurrentUserRadioButtonName = "aeoO1";
        public const string TargetMultipleUsersRadioButtonName = "dbs";
    }
}
