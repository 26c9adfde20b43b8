namespace Pelvera.DMS.Controls
{
    // Options a column mapping offers for each system field; the names are written in the
    // mapping files.
    public enum AlternatevlaueType { None, UseDefault, UseSpecifiedValue }

    public enum NameOptions { UseDefault, DestinationDefault, FromMetadata, MetadataFile, FileProperties, Function, Usefunction, SpecificValue, Specified }

    public enum SystemUserUpdateOptions { None, UseDefault, DestinationDefault, UseCurrentUser, TargetUser, MetadataFile, MetadataFileColumn, FileProperties, SummaryProperty, CustomProperty, Function, UseFunction, SpecificValue, UseSpecifiedValue, UsingDockitFieldRule }

    public enum SystemDateUpdateOptions { None, UseDefault, DestinationDefault, UseSystemDate, FileSystem, Sourcefile, MetadataFile, MetadataFileColumn, FileProperties, CustomProperty, Function, Usefunction, SpecificValue, UseSpecifiedValue, UsingDockitFieldRule }

    public enum ContentTypeOptions { UseDefault, DestinationDefault, UsingDefaultValue, IfBlankorNotExists, FromMetadata, MetadataFile, FileProperties, FromCustomProperty, Function, Usefunction, SpecificValue, Specified }

    public enum CheckInCommentOptions { Default, DestinationDefault, UsingDefaultValue, IfBlankorNotExists, FromMetadata, MetadataFile, FileProperties, CustomProperty, Function, UseFunction, SpecificValue, Specified }

    public enum ApproverCommentOptions { None, UseDefault, MetadataFileColumn, FileProperties, Usefunction, UseSpecifiedValue }

    public enum ContentApprovalStatusOptions { None, UseDefault, Approved, Denied, Pending, Draft, Scheduled, MetadataFileColumn, FromCustomProperty }

    public enum MetadataNameOptions { None, MetadataFile, FileProperties, CustomProperty, Usefunction, UseSpecified, AttachColumns, Metadata_FileName, Metadata_DocumentProperty, Metadata_Function, Metadata_Customize_Name }

    public enum MetadataSystemUserUpdateOptions { None, MetadataFile, ExcelColumn, FileProperties, DocumentProperty, CustomProperty, CurrentlyLoggedOnUser, FromMetadataMapping, MetadataFunction, Usefunction, UseSpecified, UsingDockitFieldRule = MetadataFile, UseCurrentUser = CurrentlyLoggedOnUser }

    public enum MetadataSystemDateUpdateOptions { None, MetadataFile, ExcelColumn, FileProperties, FileProperty, FolderProperty, CustomProperty, MetadataCustomize, MetadataFunction, Usefunction, UseSpecified, UsingDockitFieldRule = MetadataFile, UseSystemDate = None }

    public enum MetadataContentTypeOptions { None, MetadataFile, FileProperties, CustomProperty, Usefunction, UseSpecified, UsingDefaultValue = None }

    public enum MetadataContentApprovalStatusOptions { None, MetadataFile, LocatedInColumn, AnotherMetadataMapping, ApproveAllDrafts, FileProperties, DocumentProperty, CustomProperty, CurrentlyLoggedOnUser, MetadataFunction, Usefunction, UseSpecified }

    public enum MetadataApproverCommentOptions { None, MetadataFile, ExcelColumn, FileProperties, DocumentProperty, CustomProperty, CurrentlyLoggedOnUser, FromMetadataMapping, MetadataFunction, Usefunction, UseSpecified }

    public enum MetadataCheckInCommentOptions { None, MetadataFile, FileProperties, CustomProperty, Usefunction, UseSpecified, UsingDefaultValue = None }

    /// <summary>What a character of a rule text is.</summary>
    public enum RTBCharacterType { Value, Attribute, Element, SpecialChar, Escape }
}
