// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class LogConst
    {
        internal const string CREATE = "Create";
        internal const string LABEL_FAILED = "Label failed";
        internal const string LABEL_SUCCESS = "Label success";
        internal const string REPLICATOR = "Replicator";
        internal const string UPDATE = "Update";
    }
}
