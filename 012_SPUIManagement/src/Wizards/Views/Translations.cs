namespace SPUIManagement.Wizards.Views
{
    /// <summary>Messages of the performance tuner page.</summary>
    public static class Translations
    {
        public const string REQUIRED_FIELDS_MAP_WARNING_MESSAGE = "Please fill in all the required fields.";
    }
}
