/*
 * Export targets, numbered 0 to 4 in declaration order.
 */
namespace Pelvera.DocKIT.Core.Utilities
{
    public enum ExportType
    {
        snapshotViewer,
        LiveCompareViewer,
        reportviewerform,
        schedulereportform,
        Reports
    }
}
