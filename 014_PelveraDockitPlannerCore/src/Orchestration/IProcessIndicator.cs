using Pelvera.Dockit.Planner.Core.SharePoint;

namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    /// <summary>
    /// Shows the progress a planner job sends through the hub.
    /// </summary>
    public interface IProcessIndicator
    {
        void ReportProgress(SharePointStatisticsReport statistics);
        void ReportProgress(SharePointSourceHandler progress);
    }
}
