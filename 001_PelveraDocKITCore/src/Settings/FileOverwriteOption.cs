/*
 * Three file overwrite choices, with fixed stored values 0 to 2.
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum FileOverwriteOption
    {
        DoNotOverwrite = 0,
        Overwrite = 1,
        CreateWithDifferentName = 2,
    }
}
