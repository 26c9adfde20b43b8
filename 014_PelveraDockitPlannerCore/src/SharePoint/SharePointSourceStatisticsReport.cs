namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// The progress sink shared by every statistics report of a run.
    /// </summary>
    public sealed class SharePointSourceStatisticsReport
    {
    }
}
