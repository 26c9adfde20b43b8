/*
 * Metadata error codes with fixed values 0 to 8; NoError is 0, so an unset code means no error.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum SPMetadataErrorCode
    {
        NoError = 0,
        EmptyMetadata = 1,
        InvalidURL = 2,
        LengthExceeded = 3,
        OutOfBound = 4,
        NotConvertible = 5,
        NotFound = 6,
        NotSupported = 7,
        Unknown = 8
    }
}
