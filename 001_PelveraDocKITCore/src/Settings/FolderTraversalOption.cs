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
        None,
        // The traversal's short name of the first; files keep the first name.
        [System.Xml.Serialization.XmlIgnore]
        All = AllFilesAndFolders
    }
}
