/*
 * Item kinds; Unknown is 0, so an unset value reads Unknown.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public enum SPItemType
    {
        Unknown = 0,
        File,
        Folder
    }
}
