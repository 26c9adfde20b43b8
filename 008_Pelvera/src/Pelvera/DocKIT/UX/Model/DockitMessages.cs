namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// Names of the bound properties the models raise change notifications for, and the models' few
    /// default texts.
    /// </summary>
    internal static class DockitMessages
    {
        internal const string Action = "Action";
        internal const string AddedItemsSourcePathValue = "AddedItemsSourcePathValue";
        internal const string AddedItemsTargetPathValue = "AddedItemsTargetPathValue";
        internal const string CanEdit = "CanEdit";
        internal const string Category = "Category";
        internal const string Click_HereToPause = "Click here to pause";
        internal const string ComboVisibility = "ComboVisibility";
        internal const string Content = "Content";
        internal const string Count = "Count";
        internal const string DBClick = "DBClick";
        internal const string DateValue = "Date";
        internal const string ElapsedTime = "ElapsedTime";
        internal const string EndDate = "EndDate";
        internal const string ErrorMsg = "ErrorMsg";
        internal const string FileName = "FileName";
        internal const string FilePath = "FilePath";
        internal const string Find = "Find";
        internal const string HeightValue = "HeightValue";
        internal const string Icon = "Icon";
        internal const string IsAzureMigrationStage = "IsAzureMigrationStage";
        internal const string IsConnectionAvailable = "IsConnectionAvailable";
        internal const string IsDelete = "IsDelete";
        internal const string IsDirty = "IsDirty";
        internal const string IsEditable = "IsEditable";
        internal const string IsInitialValue = "IsInitialValue";
        internal const string IsLastItem = "IsLastItem";
        internal const string IsNewValue = "IsNewValue";
        internal const string IsRunning = "IsRunning";
        internal const string IsSelected = "IsSelected";
        internal const string JobName = "JobName";
        internal const string JobType = "JobType";
        internal const string LastItemDate = "LastItemModifiedDate";
        internal const string LoginName = "LoginName";
        internal const string MSG__ListID = "ListID";
        internal const string MSG__WebID = "WebID";
        internal const string MarginValue = "MarginValue";
        internal const string MyIcon = "MyIcon";
        internal const string Name = "Name";
        internal const string NoOfFiles = "NoOfFiles";
        internal const string NoOfItems = "NoOfItems";
        internal const string Null_UnderlineValue = "";
        internal const string Object = "Object";
        internal const string ParentSource = "ParentSource";
        internal const string PathData = "PathData";
        internal const string Personal_Url = "PersonalUrl";
        internal const string ProgressValue = "ProgressValue";
        internal const string ReginalEndDate = "ReginalEndDate";
        internal const string ReginalStartDate = "ReginalStartDate";
        internal const string Remarks = "Remarks";
        internal const string RenameValue = "RenameValue";
        internal const string Replace = "Replace";
        internal const string SPBreadCrumbPath = "SPBreadCrumbPath";
        internal const string SPListEntityName = "SPListEntityName";
        internal const string SPListFileType = "SPListFileType";
        internal const string SPListFullPath = "SPListFullPath";
        internal const string SPListGuid = "SPListGuid";
        internal const string SPListIcon = "SPListIcon";
        internal const string SPListParentUrl = "SPListParentUrl";
        internal const string SPListStatus = "SPListStatus";
        internal const string SPListType = "SPListType";
        internal const string SPOListIcon = "SPOListIcon";
        internal const string SPOTargetAbsoultePath = "SPOTargetAbsoultePath";
        internal const string SPTargetAbsoultePath = "SPTargetAbsoultePath";
        internal const string SPUniqueValue = "SPUniqueValue";
        internal const string SettingsName = "SettingsName";
        internal const string Settings_Description = "SettingsDescription";
        internal const string Size = "Size";
        internal const string SloginName = "SourceLoginName";
        internal const string SourceId = "SourceID";
        internal const string SourceName = "SourceName";
        internal const string SourceTemplateName = "SourceTemplateName";
        internal const string SourceUrl = "SourceUrl";
        internal const string SplistType = "SPListType";
        internal const string SpoBreadCrumbPath = "SPOBreadCrumbPath";
        internal const string SpoListEntityName = "SPOListEntityName";
        internal const string SpoListFileType = "SPOListFileType";
        internal const string SpoListFullPath = "SPOListFullPath";
        internal const string SpoListGuid = "SPOListGuid";
        internal const string SpoListParentUrl = "SPOListParentUrl";
        internal const string SpoListStatus = "SPOListStatus";
        internal const string SpoUniqueValue = "SPOUniqueValue";
        internal const string StartDate = "StartDate";
        internal const string Status = "Status";
        internal const string TargetID = "TargetID";
        internal const string TargetName = "TargetName";
        internal const string TargetTemplateName = "TargetTemplateName";
        internal const string TargetUrl = "TargetUrl";
        internal const string TextSemail = "SourceEmail";
        internal const string TextSgroup = "SourceGroup";
        internal const string TextTemail = "TargetEmail";
        internal const string TextTgroup = "TargetGroup";
        internal const string Title = "Title";
        internal const string TloginName = "TargetLoginName";
        internal const string TotalItems = "TotalItems";
        internal const string TypeOfItemValue = "TypeOfItemValue";
        internal const string TypeOfListValue = "TypeOfListValue";
        internal const string TypeOfSourceValue = "TypeOfSourceValue";
        internal const string UniqID = "UniqID";
        internal const string UniqueID = "UniqueID";
        internal const string UploadState = "UploadState";
        internal const string UploadedSize = "UploadedSize";
        internal const string UploadedSizeInBytes = "UploadedSizeInBytes";
        internal const string UserAccess = "UserAccess";
        internal const string UserAccountName = "UserAccountName";
        internal const string User_ID = "UserID";
        internal const string User_Name = "UserName";
        internal const string Users_EMail = "UserEmail";
        internal const string ValidationMessage = "ValidationMsg";
        internal const string WidthValue = "WidthValue";
        internal const string entity_state = "";
    }
}

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>The yes/no flags a column mapping row keeps as text.</summary>
    internal static class Constant_Tabs
    {
        internal const string Yes = "Yes";
        internal const string No = "No";
    }

    /// <summary>Starting texts of a dashboard row: its state before any run and its job category.</summary>
    internal static class Dockit365UxProperties
    {
        internal const string StatusUnstarted = "Unstarted";
        internal const string DealingProviderName = "Migration";
    }

    /// <summary>Column header texts of the dashboard.</summary>
    internal static class UXProperties
    {
        internal const string FolderNameText = "Folder Name";
    }
}
