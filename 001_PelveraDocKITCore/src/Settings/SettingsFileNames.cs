namespace Pelvera.DocKIT.Core.Settings
{
    public partial class GeneralSettings
    {
        public const string GENERAL_SETTINGS = "GeneralSettings.pset";
    }

    public partial class TimeZoneMappingSettings
    {
        public const string TIME_ZONE_MAPPING_FILE = "TimeZoneMapping.pset";
    }

    public partial class DefaultColumnSettings
    {
        public const string COL_MODIFIED = "Modified";
        public const string COL_CREATED = "Created";
        public const string COL_MODIFIED_BY = "Modified By";
    }
}
