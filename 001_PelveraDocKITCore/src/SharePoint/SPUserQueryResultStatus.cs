/*
 * User lookup results; NotFound is 0, so an unset status reads NotFound.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum SPUserQueryResultStatus
    {
        NotFound = 0,
        Found = 1,
        Multiple = 2,
        Undefined = 3
    }
}
