/*
 * Deletion outcomes; None is 0, the default of an unset value.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum DeletionState
    {
        None = 0,
        Success,
        Failed,
        Cancelled
    }
}
