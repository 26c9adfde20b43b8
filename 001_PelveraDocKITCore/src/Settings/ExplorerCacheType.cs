/*
 * Kinds of explorer cache, fixed at Site 0 and List 1.
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum ExplorerCacheType
    {
        Site = 0,
        List = 1,
    }
}
