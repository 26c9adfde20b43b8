/*
 * User lookup methods; Auto, value 0, is the default.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum SPUserQueryType
    {
        Auto = 0,
        LoginName = 1,
        DisplayName = 2,
        EmailAddress = 3,
        TrimmedLoginName = 4
    }
}
