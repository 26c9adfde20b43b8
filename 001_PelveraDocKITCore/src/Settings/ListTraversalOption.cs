/*
 * Four list traversal scopes, numbered in declaration order from All (0).
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum ListTraversalOption
    {
        All,
        TopLevelListItemsOnly,
        AllFoldersOnly,
        AllItemsOnly
    }
}
