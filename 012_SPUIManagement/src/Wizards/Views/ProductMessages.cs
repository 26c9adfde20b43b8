namespace SPUIManagement.Wizards.Views
{
    /// <summary>Headers and log names of the web page settings.</summary>
    public static class ProductMessages
    {
        public const string COLUMN_EXCLUSION_HEADER = "COLUMN EXCLUSION HEADER";
        public const string SAVE_WEBPAGES_SETTINGS_OPERATION = "SAVE WEBPAGES SETTINGS OPERATION";
        public const string SITE_EXCLUSION_HEADER = "SITE EXCLUSION HEADER";
        public const string VIEW_EXCLUSION_HEADER = "VIEW EXCLUSION HEADER";
        public const string WEB_PAGE_SETTINGS_LOAD = "WEB PAGE SETTINGS LOAD";
    }
}
