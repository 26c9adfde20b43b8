// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class ActivityMap
    {
        internal const string AnnouncementsCachedList = "Announcements cached list";
        internal const string ComPlus = "Com plus";
        internal const string DirectResult = "Direct result";
        internal const string Divider = "Divider";
        internal const string EscapedDivider = "Escaped divider";
        internal const string Fp20Url = "Fp20 url";
        internal const string GetTermSets = "Get term sets";
        internal const string GuidParentheses = "Guid parentheses";
        internal const string Id = "Id";
        internal const string SearchTermGuid = "Search term guid";
        internal const string SharePoint = "Share point";
        internal const string TaxonomyProxyUrl = "Taxonomy proxy url";
        internal const string Term = "Term";
        internal const string TermValue = "Term value";
        internal const string Tns = "Tns";
        internal static class Type
        {
            internal const string GetCachedTermSets = "Get cached term sets";
            internal const string GetTerm = "Get term";
            internal const string GetTermByDom = "Get term by dom";
            internal const string TermSetOpen = "Term set open";
            internal const string TryAddTerm = "Try add term";
            internal const string UpdateTermsCache = "Update terms cache";
        }
        internal const string ValueName = "Value name";
        internal const string WebService = "Web service";
        internal const string XPathExactMatchTermObject = "Xpath exact match term object";
        internal const string XPathStringTermLabel = "Xpath string term label";
        internal const string XPathStringTermNode = "Xpath string term node";
    }
}
