/*
 * Replication outcomes; None is 0, the rest follow declaration order.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum ReplicationState
    {
        None = 0,
        Warning,
        Failed,
        Complete,
        Cancelled,
        Ignored
    }
}
