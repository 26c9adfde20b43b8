namespace Pelvera.Common
{
    public static class Constants
    {
        /// <summary>Settings of the text files read through the Jet text driver.</summary>
        public static class Configuration
        {
            public const string DEFAULT_DELIMITER = ",";
            public const string TAB_DELIMITER = "\t";
        }
    }
}
