// The program's own string tables of the activity log, which the sources read but do not hold,
// written from their callers.
namespace Pelvera.DocKIT.Core
{
    /// <summary>The files the activity log generator writes beside the job's logs.</summary>
    internal static partial class LocalDatabase
    {
        internal const string ExportFileName = "DockitActivity.csv";
        internal const string StatisticFileName = "MigrationStatistics.xml";
    }

    /// <summary>The values of the activity log's Type column.</summary>
    internal static partial class ObjectType
    {
        internal const string Web = "Web";
        internal const string List = "List";
        internal const string Library = "Library";
        internal const string File = "File";
    }

    /// <summary>The values of the activity log's and import log's action results.</summary>
    internal static partial class ActionResult
    {
        internal const string CREATED = "Created";
        internal const string DuplicateName = "DuplicateName";
    }
}

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The values of an import log's status column.</summary>
    internal static partial class TestingReportColumnValue
    {
        internal const string OBJECT_UPDATED = "Updated";
        internal const string CANCELLED = "Cancelled";
    }
}
