/*
 * Enumerates eight page kinds, from the lookup file page through the performance tuner.
 */
namespace SPUIManagement.SPUIPage
{
    public enum SavePage
    {
        LookupFilePage,
        ColumnMapping,
        DomainMapping,
        PermissionMapping,
        UserMapping,
        SiteListTemplateMapping,
        FilterPage,
        PerformanceTuner
    }
}
