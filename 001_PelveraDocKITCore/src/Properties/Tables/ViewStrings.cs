// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.UX.View
{
    internal static class Strings
    {
        internal const string auditCategorySite = "Site";
        internal const string auditCompleted = "Completed";
        internal const string auditSubSiteDeleted = "Delete";
        internal const string auditSubSiteHasBeenDeleted = "Subsite has been deleted";
        internal const string deleteSubSiteFailedMessage = "Deleting the subsites failed: {0}";
        internal const string deletingSubSite = "Deleting subsite";
        internal const string sp2010DeleteWebEndpoint = "{0}/_api/web";
        internal const string sp2010DeployFeaturesTargetWebFailedMessage = "Activating the feature {0} on the target web failed: {1}";
        internal const string sp2010EnsureSiteFeatureEndpoint = "{0}/_api/site/features/add('{1}')";
        internal const string sp2010EnsureWebFeatureEndpoint = "{0}/_api/web/features/add('{1}')";
        internal const string sp2010GetSiteCollectionUrl = "Reading a subsite failed: {0}";
        internal const string sp2010GetSiteUrlFromList = "Reading the subsites failed: {0}";
        internal const string sp2010Id = "d:Id";
        internal const string sp2010IsPublishingFeatureList = "//m:properties";
        internal const string sp2010IsPublishingWSPSpecs = "/_api/web/webs";
        internal const string sp2010Title = "d:Title";
        internal const string sp2010Url = "d:Url";
    }
}
