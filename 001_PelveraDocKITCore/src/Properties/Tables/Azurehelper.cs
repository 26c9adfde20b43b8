// The program's own log names, which the sources read but do not hold, written from their callers.
namespace Pelvera.DocKIT.Core.Azure
{
    internal static class Azurehelper
    {
        internal const string EXCEPTION = "Exception";
        internal const string TRANSFERSTATUSID = "TransferStatusId";
        internal const string WEBPARTITEMLEVELPERMMISSION = "WebPartItemLevelPermission";
    }
}
