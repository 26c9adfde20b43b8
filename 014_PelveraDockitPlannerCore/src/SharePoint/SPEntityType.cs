namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Whether a registry entity is a file or a folder.
    /// </summary>
    internal enum SPEntityType
    {
        File,
        Folder
    }
}
