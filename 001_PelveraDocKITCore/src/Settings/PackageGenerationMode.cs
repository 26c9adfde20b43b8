/*
 * Package generation runs in Normal mode (0) or Fix mode (1).
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum PackageGenerationMode
    {
        Normal = 0,
        Fix = 1
    }
}
