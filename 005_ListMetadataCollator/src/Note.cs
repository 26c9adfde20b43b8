namespace ListMetadataCollator
{
    /// <summary>
    /// Messages the export page shows.
    /// </summary>
    internal static class Note
    {
        internal const string INVALID_LIBRARY = "The URL does not point to a list or library.";
        internal const string MetadataEmpty = "Please enter a metadata file name.";
        internal const string NullExportPath = "Please choose an export location.";
        internal const string FileNameLenthExceeds = "The file name must not be longer than 100 characters.";
        internal const string FileNameStartWith = "The file name must not start with \"" + Constants.CloseMetadata + "\".";
        internal const string ProvideValidFileName = "Please enter a valid file name.";
        internal const string PleaseSelectColumn = "Please select at least one column.";
        internal const string UnknownError = "An error occurred: {0}";
        internal const string NotCorrectpath = "The export location is not a valid path.";
        internal const string ExtensionNotProvided = "The file has no extension.";
        internal const string NullFileName = "The file name is empty.";
        internal const string FileNameAlreadyExists1 = "The file ";
        internal const string FileNameAlreadyExists2 = " already exists. Do you want to overwrite it?";
        internal const string overriteFile = "Overwrite file";
        internal const string DirectoryNotFoundMessage = "The export folder does not exist. Do you want to create it?";
        internal const string CreateDirectoryTitle = "Create folder";
    }
}
