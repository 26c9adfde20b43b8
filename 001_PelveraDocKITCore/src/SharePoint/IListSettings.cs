/*
 * Read-only view of a list's versioning flags, title, parent web URL and server-relative URL.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public interface IListSettings
    {
        bool EnableVersioning { get; }
        bool EnableMinorVersions { get; }
        string ParentWebUrl { get; }
        string Title { get; }
        string ServerRelativeUrl { get; }
    }
}
