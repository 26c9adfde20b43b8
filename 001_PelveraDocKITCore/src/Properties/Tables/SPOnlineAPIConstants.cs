// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPOnlineAPIConstants
    {
        internal const string ADD = "Add";
        internal const string IdXPath = "//m:properties/d:Id";
        internal const string TAG_REPLICATION = "Tag replication";
        internal const string TARGETROLE_FULLCONTROL = "Full Control";
        internal const string TitleXPath = "//m:properties/d:Title";
    }

    internal static class SPWebExtension
    {
        /// <summary>What goes before a REST entity type name; the names are written whole.</summary>
        internal const string SPONLINE_SP_XML_PREFIX = "";
    }
}
