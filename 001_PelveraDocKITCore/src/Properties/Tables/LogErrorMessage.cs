// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class LogErrorMessage
    {
        internal const string FILELOCK_FAILED = "Filelock failed";
        internal const string ISlOCKED_FAILED = "Isl ocked failed";
        internal const string RELEASE_FAILED = "Release failed";
    }
}
