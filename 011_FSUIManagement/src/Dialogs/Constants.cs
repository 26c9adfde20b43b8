namespace FSUIManagement.Dialogs
{
    /// <summary>Field types, conditions and file properties the filter builder offers.</summary>
    public static class Constants
    {
        public const string Currency = "Currency";
        public const string DateTime = "Date Time";
        public const string FileProperty_CreatedAt = "File Property Created At";
        public const string FileProperty_DriveItemID = "File Property Drive Item ID";
        public const string FileProperty_IsDeleted = "File Property Is Deleted";
        public const string FileProperty_IsLatestVersion = "File Property Is Latest Version";
        public const string FileProperty_IsShared = "File Property Is Shared";
        public const string FileProperty_LastModified = "File Property Last Modified";
        public const string FileProperty_MajorVersion = "File Property Major Version";
        public const string FileProperty_MinorVersion = "File Property Minor Version";
        public const string FileProperty_Path = "File Property Path";
        public const string FileProperty_SharingId = "File Property Sharing Id";
        public const string FileProperty_Size = "File Property Size";
        public const string FileProperty_WebURL = "File Property Web URL";
        public const string FolderProperty_CreatedAt = "Folder Property Created At";
        public const string FolderProperty_LastModified = "Folder Property Last Modified";
        public const string FolderProperty_WebUrl = "Folder Property Web Url";
        public const string IsEmpty = "Is Empty";
        public const string IsNotEmpty = "Is Not Empty";
        public const string MultiLineText = "Multi Line Text";
        public const string NoteNumber = "Note Number";
        public const string Number = "Number";
        public const string Text = "Text";
        public const string YesNo = "Yes No";
    }
}
