namespace FSUIManagement.Dialogs
{
    /// <summary>The copy kinds ShowMetadataForm.FolderTraversal works out from a source path.</summary>
    public static class FolderTraversalConstants
    {
        public const string Folder_to_Folder = "Folder_to_Folder";
        public const string File_to_File = "File_to_File";
        public const string Folder_to_Library = "Folder_to_Library";
        public const string Library_to_Folder = "Library_to_Folder";
        public const string Library_to_Library = "Library_to_Library";
    }
}
