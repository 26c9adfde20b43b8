/*
 * Three append choices for fill-in fields, fixed at 0 to 2.
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum FillInFieldAppendType
    {
        DoNotAppend = 0,
        UseSharePointDefault = 1,
        AppendAlways = 2,
    }
}
