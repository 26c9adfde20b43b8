// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPOnlineAPIConstants
    {
        internal const string ADD = "Add";
        internal const string IdXPath = "Id xpath";
        internal const string TAG_REPLICATION = "Tag replication";
        internal const string TARGETROLE_FULLCONTROL = "Targetrole fullcontrol";
        internal const string TitleXPath = "Title xpath";
    }
}
