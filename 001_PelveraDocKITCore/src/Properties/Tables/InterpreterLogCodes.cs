// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.SharePoint
{
    internal static class ErrorCode
    {
        internal const string InternalAssetsResolvingTermsSetDataError = "Resolving term set data";
        internal const string InternalAssetsDatetimeCultureIssue = "Date and time culture";
    }

    internal static class ExceptionCode
    {
        internal const string FieldTermUnknownError = "Field term error";
    }
}
