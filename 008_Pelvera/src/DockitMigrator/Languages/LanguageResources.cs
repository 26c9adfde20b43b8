namespace DockitMigrator.Languages
{
    /// <summary>The texts of the SharePoint job wizard's credential and site option dialogs.</summary>
    public static class LanguageResources
    {
        public const string messageTitle = "DockIT Migrator";
        public const string DestinationCredentialPage_ShareCredential = "Share the credential";
        public const string DestinationCredentialPage_DestinationCredentialProfile = "Destination credential profile";
        public const string DestinationCredentialPage_MessageBox1 = "Enter the user name.";
        public const string DestinationCredentialPage_MessageBox2 = "The user name can't start or end with a slash or a backslash.";
        public const string DestinationCredentialPage_MessageBox3 = "User name";
        public const string DestinationCredentialPage_MessageBox4 = "Enter the password.";
        public const string SiteMigrationOptionPage_Load_NotExistOnTarget = "The template does not exist on the target site.";
        public const string SiteMigrationOptionPage_LoadTemplatesButton_Click = "Reading the target site's templates failed.";
    }
}
