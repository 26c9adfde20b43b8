namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Which folder entries a traversal visits; None visits nothing.
    /// </summary>
    public enum FolderTraversalOption
    {
        AllFilesAndFolders,
        FilesOnly,
        TopLevelFilesOnly,
        FoldersOnly,
        None
    }
}
