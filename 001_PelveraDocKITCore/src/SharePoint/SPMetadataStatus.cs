/*
 * Metadata validity states, fixed 0 to 3; None is the default.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum SPMetadataStatus
    {
        None = 0,
        Valid = 1,
        Invalid = 2,
        Warning = 3
    }
}
