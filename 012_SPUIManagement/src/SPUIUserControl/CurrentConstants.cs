namespace SPUIManagement.SPUIUserControl
{
    /// <summary>Field types, operators and list-item tags of the filter builder.</summary>
    public static class CurrentConstants
    {
        public const string StrBlankTag = "[Blank]";
        public const string StrConditionEmpty = "";
        public const string StrFieldHasFullResolution = "Has Full Resolution";
        public const string StrFieldHasThumbnailSize = "Has Thumbnail Size";
        public const string StrFileExtension = "File Type";
        public const string StrFilesInLibraryListItem = "Str Files In Library List Item";
        public const string StrFilterToGetListItemInFolder = "Str Filter To Get List Item In Folder";
        public const string StrFilterToGetListItemInLibrary = "Str Filter To Get List Item In Library";
        public const string StrFolderItem = "Str Folder Item";
        public const string StrNotBlankTag = "[Not Blank]";
        public const string StrOpBeginsWithTag = "Begins With";
        public const string StrOpChangedTag = "Changed";
        public const string StrOpContainsTag = "Contains";
        public const string StrOpEndsWithTag = "Ends With";
        public const string StrOpEqualsToTag = "=";
        public const string StrOpGreaterThanEqualToTag = ">=";
        public const string StrOpGreaterThanTag = ">";
        public const string StrOpIncludesTag = "Includes";
        public const string StrOpLessThanEqualToTag = "<=";
        public const string StrOpLessThanTag = "<";
        public const string StrOpNotEqualsToTag = "<>";
        public const string StrSPFields = "Str SPFields";
        public const string StrSingleLineText = "Text";
    }
}
