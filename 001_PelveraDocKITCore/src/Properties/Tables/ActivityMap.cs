// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class ActivityMap
    {
        internal const string AnnouncementsCachedList = "Announcements cached list";
        internal const string ComPlus = "<sspIds><sspId>{0}</sspId></sspIds>";
        internal const string DirectResult = "Direct result";
        internal const string Divider = "Divider";
        internal const string EscapedDivider = ":";
        internal const string Fp20Url = "a40";
        internal const string GetTermSets = "Get term sets";
        internal const string GuidParentheses = "<termSetIds><termSetId>{0}</termSetId></termSetIds>";
        internal const string Id = "a9";
        internal const string SearchTermGuid = "//T/LS/TL[@a32='{0}']";
        internal const string SharePoint = "Share point";
        internal const string TaxonomyProxyUrl = "{0}/_vti_bin/TaxonomyClientService.asmx";
        internal const string Term = "T";
        internal const string TermValue = "a32";
        internal const string Tns = "tns";
        internal static class Type
        {
            internal const string GetCachedTermSets = "Get cached term sets";
            internal const string GetTerm = "Get term";
            internal const string GetTermByDom = "Get term by dom";
            internal const string TermSetOpen = "Term set open";
            internal const string TryAddTerm = "Try add term";
            internal const string UpdateTermsCache = "Update terms cache";
        }
        internal const string ValueName = "/T/LS/TL[@a31='true']";
        internal const string WebService = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/";
        internal const string XPathExactMatchTermObject = "Xpath exact match term object";
        internal const string XPathStringTermLabel = "/{0}/TMS/TM[@a40='{1}' and @a24='{2}']";
        internal const string XPathStringTermNode = "/{0}/TMS/TM[@a24='{1}']";
    }
}
