' Names, texts and SharePoint schema values that the synchronous object model (SPWeb ... SPFile)
' reads; written from their callers.

Namespace Pelvera.DocKIT.Utilities

    Friend NotInheritable Class BuiltInListField
        Public Const ListChoiceValue_No As String = "No"
        Public Const ListChoiceValue_Yes As String = "Yes"
    End Class

    Friend NotInheritable Class CommonConst
        Public Const DescriptionAttr As String = "Description"
        Public Const FileNames As String = "File names"
        Public Const GetListbyIDEx As String = "Get listby idex"
        Public Const GetListbyTItleEx As String = "Get listby title ex"
        Public Const InvalidPrincipalRegex As String = "[\\/:*?""<>|#{}%~&]"
        Public Const LanguageAttr As String = "Language"
        Public Const ParentWebCausedException As String = "Parent web caused exception"
        Public Const ParentWebUrl As String = "Parent web url"
        Public Const PeopleServiceName As String = "/_vti_bin/People.asmx"
        Public Const PermCollectEvent As String = "Perm collect event"
        Public Const PermCollectEx As String = "Perm collect ex"
        Public Const PermissionException As String = "Permission exception"
        Public Const QueryAutoUserIDEvent As String = "Query auto user idevent"
        Public Const QueryAutoUserIDEx As String = "Query auto user idex"
        Public Const QueryUserIDEvent As String = "Query user idevent"
        Public Const QueryUserIDEx As String = "Query user idex"
        Public Const QueryUserNameEvent As String = "Query user name event"
        Public Const QueryUserNameEx As String = "Query user name ex"
        Public Const RootWebEx As String = "Root web ex"
        Public Const SoapException As String = "Soap exception"
        Public Const TitleAttr As String = "Title"
        Public Const UrlAttr As String = "Url"
        Public Const columnDisplayName As String = "DisplayName"
        Public NotInheritable Class documentExtension
            Public Const DocExcludeAnd As String = " AND LoginName = "
            Public Const DocExcludeFilterDisplayName As String = "DisplayName = "
            Public Const DocExcludeFilterEmail As String = "Email = "
            Public Const DocExcludeFilterHash As String = "%"
            Public Const DocExcludeFilterLoginName As String = "LoginName = "
            Public Const DocExcludeFilterLoginNameLike As String = "LoginName LIKE "
            Public Const DocExcludeFilterUserID As String = "ID = "
            Public Const DocExcludeOr As String = " OR DisplayName = "
            Public Const GetSiteAdministrationTopSiteUrl As String = "/_layouts/settings.aspx"
            Public Const SingleSlash As String = "/"
            Public Const WebTempSiteGroup As String = "SiteGroup"
            Public Const WebTempXslExt As String = ".xsl"
            Public Const WsTempBlankMeetingSiteBlank As String = "Blank Meeting Workspace"
            Public Const WsTempBlankMeetingSiteList As String = "Meeting Workspace"
            Public Const WsTempBlankSite As String = "Blank Site"
            Public Const WsTempBlogSite As String = "Blog"
            Public Const WsTempCustomList As String = "Custom List"
            Public Const WsTempDocCenter As String = "Document Center"
            Public Const WsTempGroupWorkspace As String = "Group Work Site"
            Public Const WsTempIndividualBookings As String = "Individual Bookings"
            Public Const WsTempResourcePlanning As String = "Resource Planning"
            Public Const WsTempSearchSite As String = "Search Center"
            Public Const WsTempTeam As String = "Team Site"
            Public Const WsTempWikiSite As String = "Wiki Site"
        End Class
        Public Const userAll As String = "All"
        Public Const userMultipleFound As String = "-2"
    End Class

    Friend NotInheritable Class CommonConstants
        Public Const AllItems As String = "AllItems.aspx"
        Public Const AspxExt As String = ".aspx"
        Public Const BaseType As String = "BaseType"
        Public Const BooleanTrue As String = "True"
        Public Const CALCULATED_VALIDATION As String = "Validation"
        Public Const CalendarType As String = "CalendarType"
        Public Const DefaultView As String = "View"
        Public Const DefaultViewPage As String = "AllItems.aspx"
        Public Const DefaultViews As String = "DefaultViews"
        Public Const Description As String = "Description"
        Public Const ERR_FIELD_BUILD_SCHEMA_FAIL As String = "Err field build schema fail"
        Public Const ERR_LIST_BUILD_SCHEMA_FAIL As String = "Err list build schema fail"
        Public Const ERR_LIST_SERVER_RELATIVE_URL_NOT_CORRECT As String = "Err list server relative url not correct"
        Public Const ERR_LIST_WORKFLOW_HISTORY_CAN_NOT_SET_URL As String = "Err list workflow history can not set url"
        Public Const EmptyString As String = ""
        Public Const EnableFolderCreation As String = "EnableFolderCreation"
        Public Const EnablePeopleSelector As String = "EnablePeopleSelector"
        Public Const EnableVersionCount As String = "MajorVersionLimit"
        Public Const ExcludeFromOfflineClient As String = "ExcludeFromOfflineClient"
        Public Const ExternalListDisplayFormName As String = "DispForm.aspx"
        Public Const FROM_ID As String = "RegionalSettings"
        Public Const Hyphen As String = "-"
        Public Const ID As String = "ID"
        Public Const LanguageCode As String = "Language"
        Public Const ListDefinition As String = "List"
        Public Const Locale As String = "Locale"
        Public Const Name As String = "Name"
        Public Const Period As String = "."
        Public Const SendToLocationUrl As String = "SendToLocationUrl"
        Public Const Slash As String = "/"
        Public Const TimeInFormat As String = "Time24"
        Public Const TimeZone As String = "TimeZone"
        Public Const Title As String = "Title"
        Public Const Version As String = "Version"
    End Class

    Friend NotInheritable Class CommonLog
        Public Const Category As String = "Category"
        Public Const ChoiceItem As String = "Choice item"
        Public Const EnsureUserLog As String = "Ensure user log"
        Public Const EventEnsureUser As String = "Event ensure user"
        Public Const EventGetClientVersion As String = "Event get client version"
        Public Const EventGetCreateSchema As String = "Event get create schema"
        Public Const EventGetUpdateSchema As String = "Event get update schema"
        Public Const EventGetXmlRespMethod As String = "Event get xml resp method"
        Public Const EventInitializeManageSubscription As String = "Event initialize manage subscription"
        Public Const EventObjectIDAssignmentException As String = "Event object idassignment exception"
        Public Const EventXmlWrite As String = "Event xml write"
        Public Const FieldCategory As String = "Field category"
        Public Const PageItem As String = "Page item"
    End Class

    Friend NotInheritable Class ConstantString
        Public Const AddMembers As String = "Add members"
        Public Const Administrator As String = "Administrator"
        Public Const AnErrorOccured As String = "An error occurred for "
        Public Const AnErrorOccuredWhileGettingRoleAssignment As String = "An error occured while getting role assignment"
        Public Const AnErrorOccuredWhileProcessingUserNode As String = "An error occured while processing user node"
        Public Const AnErrorOccurredWhileGettingRoleAssignmentFor As String = "An error occurred while getting the role assignment for "
        Public Const AnErrorOccurredWhileGettingRoleAssignmentForGroup As String = "An error occurred while getting the role assignment for group "
        Public Const Approve As String = "Approve"
        Public Const CollectRoleDefinitionMembers As String = "Collect role definition members"
        Public Const Contribute As String = "Contribute"
        Public Const Contributor As String = "Contributor"
        Public Const Design As String = "Design"
        Public Const ErrorCollectingRoleAssignment As String = "Error collecting role assignment"
        Public Const ExceptionInSPGroupClass As String = "Exception in spgroup class"
        Public Const FullControl As String = "Full Control"
        Public Const GettingRoleAssignmentForSubsite As String = " while getting the role assignments of the subsite"
        Public Const Guest As String = "Guest"
        Public Const InitializeSPUser As String = "Initialize spuser"
        Public Const Key_Description As String = "Description"
        Public Const Key_Email As String = "Email"
        Public Const Key_Hidden As String = "Hidden"
        Public Const Key_ID As String = "ID"
        Public Const Key_IsDomainGroup As String = "IsDomainGroup"
        Public Const Key_IsSiteAdmin As String = "IsSiteAdmin"
        Public Const Key_IsUser As String = "IsUser"
        Public Const Key_LoginName As String = "LoginName"
        Public Const Key_Name As String = "Name"
        Public Const Key_Notes As String = "Notes"
        Public Const Key_OID As String = "OID"
        Public Const Key_PermissionMask As String = "PermissionMask"
        Public Const Key_RoleType As String = "RoleType"
        Public Const Read As String = "Read"
        Public Const Reader As String = "Reader"
        Public Const Role As String = "Role"
        Public Const SPRoleDefinitionText As String = "Sprole definition text"
        Public Const SPUserGetRoleCollectionText As String = "Spuser get role collection text"
        Public Const User As String = "User"
        Public Const UserTextStart As String = "User text start"
        Public Const WebDesigner As String = "Web Designer"
    End Class

    Friend NotInheritable Class DocKITResourceManager
        Public Const FModuleNameFileVersion As String = "Fmodule name file version"
        Public Const GuidEmpty As String = "00000000-0000-0000-0000-000000000000"
        Public Const PApprovalStatus As String = "Papproval status"
        Public Const PContentTypeName As String = "Pcontent type name"
        Public Const PCreatedISO As String = "vti_timecreated"
        Public Const PID As String = "vti_sourcecontrolversion"
        Public Const PLoadFromXmlElement As String = "Pload from xml element"
        Public Const PSetProperties As String = "Pset properties"
        Public Const PSharePointApprovalComment As String = "_ModerationComments"
        Public Const PVersionAppStatus As String = "_ModerationStatus"
        Public Const PVersionCType As String = "ContentType"
        Public Const PWikiPropertyName As String = "WikiField"
        Public Const PcheckinComment As String = "vti_sourcecontrolcheckincomment"
        Public Const PcheckinCommentForVersionPart As String = "_CheckinComment"
        Public Const PcreatedBy As String = "vti_author"
        Public Const PcreatedLocale As String = "Created"
        Public Const PcreatedStr As String = "vti_timelastmodified"
        Public Const PinternalName As String = "\"
        Public Const PowsfilesizePropertyAttribute As String = "vti_filesize"
        Public Const PowsfilesizePropertyName As String = "File_x0020_Size"
        Public Const Pstring As String = "<"
        Public Const SharepointUrl As String = "url"
        Public Const Slash As String = "/"
        Public Const datatypeString As String = "UI:"
    End Class

    Friend NotInheritable Class DockitResources
        Public Const Approved_Approval_Status_Text As String = "0"
        Public Const Attachment_Type As String = "Attachments"
        Public Const AverageRating_Type As String = "AverageRating"
        Public Const Awaiting_Modified_Version_Second_Element As String = "Pending"
        Public Const Boolean_Type As String = "Boolean"
        Public Const CategoryLogistics As String = "Category logistics"
        Public Const CategoryVersionCollection As String = "Category version collection"
        Public Const CategoryVersionMetadata As String = "Category version metadata"
        Public Const ContentTypeId As String = "ContentTypeId"
        Public Const ContentType_Name As String = "ContentType"
        Public Const DateOnly As String = "DateOnly"
        Public Const DateTime_Type As String = "DateTime"
        Public Const Draft_Approval_Status_Text As String = "3"
        Public Const Draft_Modified_Version_Fourth_Element As String = "Draft"
        Public Const Enhanced_Rich_Text_Display_Name As String = "Enhanced Rich Text"
        Public Const Enhanced_Rich_Text_EncodedFormula As String = "ows_PublishingPageContent"
        Public Const GetFieldValueEx As String = "Get field value ex"
        Public Const GetFieldValueEx_For_Changedfields As String = "Get field value ex for changedfields"
        Public Const ID As String = "ID"
        Public Const Lookupmulti_Type As String = "LookupMulti"
        Public Const Metadata_Navigation_Type As String = "TaxonomyFieldTypeMulti"
        Public Const Modified_With_No_Content_Approval_Status_Text As String = "4"
        Public Const MultiValueLookup_Type As String = "LookupMulti"
        Public Const One_Boolean_Value As String = "1"
        Public Const Pending_Approval_No_Content_Version_Fifth_Element As String = "Scheduled"
        Public Const Pending_Approval_Status_Text As String = "2"
        Public Const PopulateApproveStatuVersion As String = "Populate approve statu version"
        Public Const PopulateFieldVersionByRollUp As String = "Populate field version by roll up"
        Public Const PopulateFieldVersionByRollUp_For_Versions As String = "Populate field version by roll up for versions"
        Public Const PopulateFieldVersionNew As String = "Populate field version new"
        Public Const PopulateFieldVersionNew_Calling_ListTextVersions As String = "Populate field version new calling list text versions"
        Public Const PopulateFieldVersionParallel As String = "Populate field version parallel"
        Public Const PopulateFieldVersionParallel_Calling_ListTextVersions As String = "Populate field version parallel calling list text versions"
        Public Const PopulateVersionFieldValues As String = "Populate version field values"
        Public Const PopulateVersionForBooleanField As String = "Populate version for boolean field"
        Public Const PopulateVersionForLookupField As String = "Populate version for lookup field"
        Public Const PopulateVersionForUserField As String = "Populate version for user field"
        Public Const PopulateVersionMetadata As String = "Populate version metadata"
        Public Const ProcessRpcface As String = "Process rpcface"
        Public Const ProcessRpcface_Parallel As String = "Process rpcface parallel"
        Public Const Published_Modified_Version_Third_Element As String = "Approved"
        Public Const Rating_Type As String = "RatingCount"
        Public Const Rejected_Approval_Status_Text As String = "1"
        Public Const Rejected_Modified_Version_First_Element As String = "Rejected"
        Public Const Semicolon_Replacement As String = ";"
        Public Const Summary_VersionCollection_For_All_Listitems As String = "Summary version collection for all listitems"
        Public Const Taxonomy_Label_Separator As String = "|"
        Public Const Taxonomy_Type_Multiple As String = "TaxonomyFieldTypeMulti"
        Public Const Taxonomy_Type_Single As String = "TaxonomyFieldType"
        Public Const True_Boolean_Value As String = "True"
        Public Const UserMulti_Type As String = "UserMulti"
        Public Const User_Type As String = "User"
        Public Const XDocument_Type As String = "1"
        Public Const XFile_Modified As String = "Modified"
        Public Const XMetadata_And As String = ";#"
        Public Const Yes_Boolean_Value As String = "Yes"
        Public Const current_version As String = "Current version"
        Public Const field_Title_Label As String = "Field title label"
        Public Const history_version As String = "History version"
        Public Const lookup_Type As String = "Lookup"
        Public Const user_field_Label As String = "User field label"
        Public Const version_ApprovalStatus As String = "_ModerationStatus"
        Public Const version_CREATED As String = "Created"
        Public Const version_Date_Filter_End As String = "'"
        Public Const version_Date_Modified_In_History As String = "Modified"
        Public Const version_Default As String = "@"
        Public Const version_Editor As String = "Editor"
        Public Const version_Editor_Display_Name As String = "Modified By"
        Public Const version_Enhanced_RichText As String = "PublishingPageContent"
        Public Const version_Guid As String = "GUID"
        Public Const version_Guid_Display_Name As String = "GUID"
        Public Const version_Hidden_Key As String = "_Hidden"
        Public Const version_ID As String = "VersionID = "
        Public Const version_MODIFIED As String = "Modified"
        Public Const version_Modified_larger_than As String = "ModifiedDate > '"
        Public Const version_Modified_smaller_than As String = "ModifiedDate < '"
        Public Const version_MultipleLineOfText As String = "Note"
        Public Const version_MultipleLineOfText_Display_Name As String = "Multiple lines of text"
        Public Const version_Snapshot As String = "ows_Snapshot"
        Public Const version_Spb_Webpartid As String = "SPBWebPartID"
        Public Const version_Value As String = "Value"
        Public Const version_Version_Column As String = "version"
        Public Const version__Hidden As String = "_Hidden"
        Public Const version_modified_asc As String = "ModifiedDate ASC"
        Public Const version_modified_desc As String = "ModifiedDate DESC"
    End Class

    Friend NotInheritable Class ElementKeys
        Public Const ATTRIBUTE_Crowds_XML As String = "a40"
        Public Const ATTRIBUTE_Name_XML As String = "a32"
        Public Const ATTRIBiUTE_Name_XML As String = "a32"
        Public Const AX_SHAREPOINT_2008_NAMESPACE As String = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/"
        Public Const AX_SHAREPOINT_PREFIX As String = "tx"
        Public Const DOT_ESCAPECHAR As String = ";"
        Public Const ELEM_AttributeSTRING_BEGIN As String = "ows_"
        Public Const ELEM_DATA_ELEMENT_BEGIN_ELEM As String = "rs:data"
        Public Const ELEM_DOCELEMENT_BEGIN As String = ""
        Public Const ELEM_LOOKUPVALUEMAPKEY As String = "ows_ID"
        Public Const LCID_EN_US As String = "1033"
        Public Const QUERY_OPTION_VIEWFIELDS_BEGIN As String = "<FieldRef Name='"
        Public Const QUERY_OPTION_VIEWFIELDS_END As String = "' />"
        Public Const QUERY_WHERE_BEGIN As String = "<Where><Eq><FieldRef Name='"
        Public Const QUERY_WHERE_DATETIME_VALUE_COMPARISON_FORMAT As String = "yyyy-MM-ddTHH:mm:ssZ"
        Public Const QUERY_WHERE_END As String = "</Value></Eq></Where>"
        Public Const QUERY_WHERE_MIDDLE As String = "' /><Value Type='Text'>"
        Public Const SSPID_CURRENT_FORMAT As String = "<sspId>{0}</sspId>"
        Public Const TERMSETID_CURRENT_FORMAT As String = "<termSetId>{0}</termSetId>"
        Public Const TERMSTOREID_CURRENT As String = "<termStoreIds><termStoreId>00000000-0000-0000-0000-000000000000</termStoreId></termStoreIds>"
        Public Const TERMS_SEARCH_XML As String = "<TermIdList><TermId>{0}</TermId></TermIdList>"
        Public Const TERM_PATH_FORMAT_FOR_LIST_COLUMNS As String = "{0}:{1}"
        Public Const XPATH_ATTRIBUTE_InnerMostAttribute As String = "a32"
        Public Const XPATH_TERM_COMPARISON As String = "//T[@a9='{0}']"
    End Class

    Friend NotInheritable Class ErrorMessageKeys
        Public Const ERR_ADD_CHOICES As String = "Err add choices"
        Public Const ERR_ASSIGNING_BDC_PROPERTIES As String = "Err assigning bdc properties"
        Public Const ERR_ASSIGNING_LOOKUPFIELD_PROPERTIES As String = "Err assigning lookupfield properties"
        Public Const ERR_ASSIGN_HIDDEN_NOTE_FIELD As String = "Err assign hidden note field"
        Public Const ERR_FETCHING_LOOKUPITEMCOLLECTION_1 As String = "Err fetching lookupitemcollection 1"
        Public Const ERR_LOOKUP_DISPLAYFIELD_NULL As String = "Err lookup displayfield null"
        Public Const ERR_REQ_LOOKUP_PROPERTIES_NULL_GET1 As String = "Err req lookup properties null get1"
        Public Const ERR_REQ_LOOKUP_PROPERTIES_NULL_GET2 As String = "Err req lookup properties null get2"
        Public Const ERR_REQ_LOOKUP_PROPERTIES_NULL_GET3 As String = "Err req lookup properties null get3"
        Public Const ERR_SECONDARY_FIELDS_NOT_SUPPORTED_SP2003 As String = "Err secondary fields not supported sp2003"
        Public Const ERR_SPDONOT_SUPPORT_CAML As String = "Err spdonot support caml"
        Public Const Err_fetching_termsetproperty As String = "Err fetching termsetproperty"
        Public Const Err_generic1 As String = "Err generic1"
    End Class

    Friend NotInheritable Class FieldElementKeys
        Public Const ATTR_LIST_OTHER As String = "Self"
        Public Const ATTR_List As String = "List"
        Public Const ATTR_MULTI As String = "Mult"
        Public Const ATTR_ShowField As String = "ShowField"
        Public Const ELEM_CHOICES_ELEMENT As String = "CHOICES"
        Public Const ELEM_CUSTOMPROPERTIES_ELEMENT As String = "Customization"
        Public Const ELEM_DefaultValue As String = "Default"
        Public Const ELEM_PRPORPERY As String = "Property"
        Public Const ELEM_Value As String = "Value"
    End Class

    Friend NotInheritable Class FieldTypeKeys
        Public Const FieldTypeName_BusinessData As String = "BusinessData"
        Public Const FieldTypeName_Choice As String = "Choice"
        Public Const FieldTypeName_Computed As String = "Computed"
        Public Const FieldTypeName_DateTime As String = "DateTime"
        Public Const FieldTypeName_Lookup As String = "Lookup"
        Public Const FieldTypeName_LookupAndGroup As String = "UserMulti"
        Public Const FieldTypeName_LookupMult As String = "LookupMulti"
        Public Const FieldTypeName_MultipleChoice As String = "MultiChoice"
        Public Const FieldTypeName_MultipleLineOfText As String = "Note"
        Public Const FieldTypeName_Note As String = "Note"
        Public Const FieldTypeName_Picture As String = "Image"
        Public Const FieldTypeName_TaxonomyFieldType As String = "TaxonomyFieldType"
        Public Const FieldTypeName_TaxonomyMultyFieldType As String = "TaxonomyFieldTypeMulti"
        Public Const FieldTypeName_Thumbnail As String = "Thumbnail"
    End Class

    Friend NotInheritable Class InternalSymbol
        Public Const Attachments As String = "/Attachments/"
        Public Const BooleanFalseText As String = "False"
        Public Const BooleanTrueText As String = "True"
        Public Const CapForwardSlash As String = "/"
        Public Const EscapedSeparator As String = ";;"
        Public Const EscapedTagSeparator As String = "##"
        Public Const FolderSuffix As String = "1"
        Public Const ForwardSlash As String = "/"
        Public Const HtmlLineBreak As String = "<br>"
        Public Const HtmlParagraphBreak As String = "</p>"
        Public Const HttpPrefix As String = "http://"
        Public Const HttpsPrefix As String = "https://"
        Public Const InvalidItemUrl As String = "Invalid item url"
        Public Const MultiTermSeparator As String = ";#"
        Public Const NewLine As String = "" & vbLf & ""
        Public Const OneString As String = "1"
        Public Const TagSeparator As String = "#"
        Public Const Tilde As String = "~"
        Public Const ValueSeparator As String = ";#"
        Public Const ValueTerminator As String = "|"
        Public Const ZeroString As String = "0"
    End Class

    Friend NotInheritable Class LanguageConstants
        Public Const CCK As String = "UserMulti"
        Public Const CCL As String = "User"
        Public Const CHCS As String = "Choice"
        Public Const CMLM As String = "vti_timelastmodified"
        Public Const CRP As String = ""
        Public Const CT As String = "Ct"
        Public Const CTL As String = ""
        Public Const CTN As String = "ContentType"
        Public Const CTP As String = "ContentTypeId"
        Public Const Content_Type As String = "Content Type"
        Public Const Eq As String = "<Where><Eq><FieldRef Name='FileLeafRef' /><Value Type='Text'>"
        Public Const FOM As String = ".master"
        Public Const [FOR] As String = ".aspx"
        Public Const GetTaxonomyGuidError As String = "Get taxonomy guid error"
        Public Const ID As String = "ID"
        Public Const IDDT As String = "_dlc_DocId"
        Public Const LM As String = "ows__UIVersionString"
        Public Const LangDateTimeMatch As String = "TR|"
        Public Const ModerationStatus As String = "ows__ModerationStatus"
        Public Const MyCQ As String = ";"
        Public Const MyLS As String = "{0};"
        Public Const MySM As String = ";;"
        Public Const MySl As String = ";#"
        Public Const RPCTaxonomyValueFormatError As String = "Rpctaxonomy value format error"
        Public Const RT As String = "ows_Title"
        Public Const SLH As String = "/"
        Public Const SPM As String = "ows_"
        Public Const SRS As String = ";#"
        Public Const TB As String = " />"
        Public Const TF As String = "Tf"
        Public Const USRCXS As String = "Currency"
        Public Const XP As String = "</Value></Eq></Where>"
        Public Const acID As String = "FileLeafRef"
        Public Const accueil As String = "Lookup"
        Public Const approvalAttribute As String = "_ModerationStatus"
        Public Const category1 As String = "Category1"
        Public Const chc As String = "Calculated"
        Public Const cmlf As String = "vti_author"
        Public Const created As String = "Created"
        Public Const createdField As String = "Created_x0020_Date"
        Public Const createdPropertyError As String = "Created property error"
        Public Const ctID As String = "ID"
        Public Const cwc As String = "|"
        Public Const cwd As String = ";#"
        Public Const cyx As String = "|"
        Public Const dateTime As String = "DateTime"
        Public Const defaultDataSeparator As String = ";#"
        Public Const defaultDelimeter As String = ","
        Public Const docUrlField As String = "EncodedAbsUrl"
        Public Const docUrlKey As String = "Document URL"
        Public Const errorH As String = "Error h"
        Public Const fileAssoc As String = "ows_FileDirRef"
        Public Const fileContainer As String = "FileDirRef"
        Public Const fileMetadataError As String = "File metadata error"
        Public Const fileMetadataErrorEx As String = "File metadata error ex"
        Public Const fileMetadataFieldValue As String = "File metadata field value"
        Public Const fileMetadataFieldValueEx As String = "File metadata field value ex"
        Public Const fileMetadataGet As String = "File metadata get"
        Public Const fileMetadataNotCachedError As String = "File metadata not cached error"
        Public Const fileRef As String = "ows_FileRef"
        Public Const fileSize As String = "File_x0020_Size"
        Public Const fileType As String = "File_x0020_Type"
        Public Const fileVersionNum As String = "Version"
        Public Const folder As String = "Folder"
        Public Const folder1 As String = "Folder1"
        Public Const folderMetadata5Error As String = "Folder metadata5 error"
        Public Const folderMetadataNotCachedError As String = "Folder metadata not cached error"
        Public Const fr As String = "<FieldRef Name="
        Public Const fs As String = "<Where><Eq><FieldRef Name='FileLeafRef' /><Value Type='File'>"
        Public Const fsObjType As String = "ows_FSObjType"
        Public Const gp As String = "Modified"
        Public Const ifcreated As String = "User"
        Public Const linkCDT As String = "_UIVersionString"
        Public Const lookup As String = "Lookup"
        Public Const metadata As String = "metadata"
        Public Const metadataError As String = "Metadata error"
        Public Const multiChoice As String = "MultiChoice"
        Public Const multiChoiceFieldFailure As String = "Multi choice field failure"
        Public Const multiChoiceValues As String = "MultiChoice"
        Public Const myName As String = "ows_EncodedAbsUrl"
        Public Const myQ As String = "ows_FileLeafRef"
        Public Const mySA As String = "ows_BaseName"
        Public Const mySK As String = "ows_File_x0020_Type"
        Public Const mySW As String = "ows_Author"
        Public Const mySo As String = "Computed"
        Public Const mySq As String = "TaxonomyFieldType"
        Public Const mySr As String = "TaxonomyFieldTypeMulti"
        Public Const mySt As String = "Integer"
        Public Const myString As String = "Text"
        Public Const mySu As String = "ows_Editor"
        Public Const number As String = "Number"
        Public Const nutch As String = "vti_modifiedby"
        Public Const objectIdentityFailure4 As String = "Object identity failure4"
        Public Const objectModelFailure7 As String = "Object model failure7"
        Public Const obtainTaxonomyValuesError As String = "Obtain taxonomy values error"
        Public Const pendingActInfo As String = "Pending activity"
        Public Const retentionDeferDate As String = "_dlc_ExpireDateSaved"
        Public Const sourceFile As String = "_CopySource"
        Public Const statusField As String = "_Status"
        Public Const stringDateFormatError As String = "String date format error"
        Public Const title As String = "Title"
        Public Const valueSeparator As String = ";"
        Public Const versionLabel As String = "Version"
        Public Const xt As String = "ows_ID"
        Public Const yesNo As String = "Boolean"
    End Class

    Friend NotInheritable Class MappingNumber
        Public Const ListItemAttachments As String = "List item attachments"
        Public Const ListItems As String = "List items"
        Public Const ListItems_Taxonomy As String = "List items taxonomy"
        Public Const Utility_ConvertToVersion As String = "Utility convert to version"
    End Class

    Friend NotInheritable Class OperationNumber
        Public Const ListItem_ApprovalStatus As String = "List item approval status"
        Public Const ListItem_AssociateByItemUrl As String = "List item associate by item url"
        Public Const ListItem_AttachmentExists As String = "List item attachment exists"
        Public Const ListItem_Attachments As String = "List item attachments"
        Public Const ListItem_ContentTypeName As String = "List item content type name"
        Public Const ListItem_GetMultiValue As String = "List item get multi value"
        Public Const ListItem_HasAttachements As String = "List item has attachements"
        Public Const ListItem_InsideInterProperty As String = "List item inside inter property"
        Public Const ListItem_ModifiedBy As String = "List item modified by"
        Public Const ListItem_ObjectType As String = "List item object type"
        Public Const ListItem_ProcessMetadata As String = "List item process metadata"
        Public Const ListItem_ProcessProperties As String = "List item process properties"
        Public Const ListItem_PropertyHashTableCSOMFailCase_001 As String = "List item property hash table csomfail case 001"
        Public Const ListItem_SetPropertiesFromNode As String = "List item set properties from node"
        Public Const ListItem_SetPropertiesFromRPC As String = "List item set properties from rpc"
        Public Const ListItem_TimeCreated As String = "List item time created"
        Public Const ListItem_TimeModified As String = "List item time modified"
        Public Const Utility_ConvertToVersion_001 As String = "Utility convert to version 001"
    End Class

    Friend NotInheritable Class PropertyKeys
        Public Const Property_AllowFillInChoice As String = "AllowFillInChoice"
        Public Const Property_HiddenNoteField As String = "HiddenNoteField"
        Public Const Property_SSPId As String = "SspId"
        Public Const Property_SSPgd As String = "SspId"
    End Class

    Friend NotInheritable Class RpcTextDataStructure
        Public Const ApprovalStatus As String = "_ModerationStatus"
        Public Const AttributePrefix As String = "ows_"
        Public Const AuthorAttributeName As String = "ows_Author"
        Public Const CoaHistoryVersionPrefix As String = "@"
        Public Const ContentTypeId As String = "ContentTypeId"
        Public Const Created As String = "Created"
        Public Const CreatedByPropertyName As String = "Created By"
        Public Const DateOnlyFormat As String = "DateOnly"
        Public Const DavUrlAttributeName As String = "ows_EncodedAbsUrl"
        Public Const DocIconAttributeName As String = "ows_DocIcon"
        Public Const DocIconKey As String = "DocIcon"
        Public Const DocIconPropertyName As String = "Type"
        Public Const DocIconRpcKey As String = "vti_docicon"
        Public Const EditorAttributeName As String = "ows_Editor"
        Public Const EventEndDate As String = "EndDate"
        Public Const EventStartDate As String = "EventDate"
        Public Const FSObjAttributeName As String = "ows_FSObjType"
        Public Const FieldRefXmlStart As String = "<FieldRef Name="
        Public Const FieldType_AllDayEvent As String = "AllDayEvent"
        Public Const FieldType_Boolean As String = "Boolean"
        Public Const FieldType_Calculated As String = "Calculated"
        Public Const FieldType_Choice As String = "Choice"
        Public Const FieldType_Counter As String = "Counter"
        Public Const FieldType_Currency As String = "Currency"
        Public Const FieldType_DateTime As String = "DateTime"
        Public Const FieldType_File As String = "File"
        Public Const FieldType_GridChoice As String = "GridChoice"
        Public Const FieldType_Guid As String = "Guid"
        Public Const FieldType_Integer As String = "Integer"
        Public Const FieldType_Lookup As String = "Lookup"
        Public Const FieldType_LookupMulti As String = "LookupMulti"
        Public Const FieldType_MultiChoice As String = "MultiChoice"
        Public Const FieldType_Note As String = "Note"
        Public Const FieldType_Number As String = "Number"
        Public Const FieldType_RelatedField As String = "RelatedField"
        Public Const FieldType_Taxonomy As String = "Taxonomy"
        Public Const FieldType_TaxonomyMulti As String = "TaxonomyMulti"
        Public Const FieldType_Text As String = "Text"
        Public Const FieldType_User As String = "User"
        Public Const FieldType_UserMulti As String = "UserMulti"
        Public Const FileLeafRefAttributeName As String = "ows_FileLeafRef"
        Public Const FileLeafRefKey As String = "FileLeafRef"
        Public Const FileLeafRefPropertyName As String = "Name"
        Public Const FileNameKey As String = "FileName"
        Public Const FileRefAttributeName As String = "ows_FileRef"
        Public Const ID As String = "ID"
        Public Const IDAttributeName As String = "ows_ID"
        Public Const ItemFileExtension As String = "_.000"
        Public Const LinkFilenameAttributeName As String = "ows_LinkFilename"
        Public Const LinkFilenameKey As String = "LinkFilename"
        Public Const LinkTitleAttributeName As String = "ows_LinkTitle"
        Public Const LinkTitleKey As String = "LinkTitle"
        Public Const LinkTitleNoMenuKey As String = "LinkTitleNoMenu"
        Public Const ModerationStatusAttributeName As String = "ows__ModerationStatus"
        Public Const Modified As String = "Modified"
        Public Const ModifiedByPropertyName As String = "Modified By"
        Public Const NameAttributeName As String = "ows_Name"
        Public Const NodeAttributeName As String = "ows_ServerUrl"
        Public Const OWS_FSObjType As String = "FSObjType"
        Public Const SurveyCompletedKey As String = "Completed"
        Public Const SurveyCompletedPropertyName As String = "Completed"
        Public Const SurveyCompletedValue As String = "1"
        Public Const TimeLastModified As String = "vti_timelastmodified"
        Public Const TitleAttributeName As String = "ows_Title"
        Public Const TitleColumnKey As String = "Title"
        Public Const TitlePropertyName As String = "Title"
        Public Const UIVersionStringKey As String = "_UIVersionString"
        Public Const URLColumnKey As String = "URL"
        Public Const UniqueIdKey As String = "UniqueId"
        Public Const UrlAttributeName As String = "ows_URL"
        Public Const VersionAttributeName As String = "ows__UIVersionString"
        Public Const VersionRpcKey As String = "vti_sourcecontrolversion"
        Public Const XmlEnd As String = " />"
        Public Const XmlLinkTitleQueryStart As String = "<Where><Eq><FieldRef Name='LinkTitle' /><Value Type='Text'>"
        Public Const xmlCreated As String = "Created_x0020_Date"
        Public Const xmlModified As String = "Last_x0020_Modified"
    End Class

    Friend NotInheritable Class SPFamily
        Public Const SP2003 As SPVersionFamily = SPVersionFamily.SharePoint2003
        Public Const SP2007 As SPVersionFamily = SPVersionFamily.SharePoint2007
        Public Const SP2010 As SPVersionFamily = SPVersionFamily.SharePoint2010
    End Class

    Friend NotInheritable Class SPWebTemplate
        Public Const BlankSite As String = "STS#1"
        Public Const Blog As String = "BLOG#0"
        Public Const CustomList As String = "CUSTOMLIST#0"
        Public Const DocumentCenter As String = "BDR#0"
        Public Const GroupWorkspace As String = "SGS#0"
        Public Const IndividualBooking As String = "SGS#1"
        Public Const MeetingList As String = "MPS#1"
        Public Const MeetingWorkspace As String = "MPS#0"
        Public Const ResourcePlanning As String = "SGS#2"
        Public Const Search As String = "SRCHCEN#0"
        Public Const Team As String = "STS#0"
        Public Const Wiki As String = "WIKI#0"
    End Class

    Friend NotInheritable Class SiteDataConstants
        Public Const CHOICE_ELEMENT As String = "CHOICES"
        Public Const FIELDS As String = "Fields"
    End Class

    Friend NotInheritable Class StringFunctions
        Public Shared Function AspxPage() As String
            Return ".aspx"
        End Function
        Public Shared Function BeginQueryString() As String
            Return "<View Scope='RecursiveAll'><Query><Where><Eq><FieldRef Name='FileLeafRef' /><Value Type='Text'>"
        End Function
        Public Shared Function BeginQueryStringLayout() As String
            Return "<View><Query><Where><Eq><FieldRef Name='FileLeafRef' /><Value Type='Text'>"
        End Function
        Public Shared Function CanNotGetItemsString() As String
            Return "Can not get items string"
        End Function
        Public Shared Function CannotGetFieldsString() As String
            Return "Cannot get fields string"
        End Function
        Public Shared Function CannotGetListSchemaString() As String
            Return "Cannot get list schema string"
        End Function
        Public Shared Function CannotGetSharePointContentTypes() As String
            Return "Cannot get share point content types"
        End Function
        Public Shared Function CannotGetTimeZoneString() As String
            Return "Cannot get time zone string"
        End Function
        Public Shared Function CannotOpenRootWebString() As String
            Return "Cannot open root web string"
        End Function
        Public Shared Function CannotOpenWebString() As String
            Return "Cannot open web string"
        End Function
        Public Shared Function CollectListItemsString() As String
            Return "Collect list items string"
        End Function
        Public Shared Function DavForward() As String
            Return "/_vti_history/"
        End Function
        Public Shared Function DefaultViewUrl() As String
            Return "DefaultViewUrl"
        End Function
        Public Shared Function DiscussionBoard() As String
            Return "Discussion Board"
        End Function
        Public Shared Function DocKITContent() As String
            Return "http://schemas.microsoft.com/sharepoint/"
        End Function
        Public Shared Function EndQuery() As String
            Return "</Value></Eq></Where></Query></View>"
        End Function
        Public Shared Function EndQueryString() As String
            Return "</Value></Eq></Where></Query></View>"
        End Function
        Public Shared Function [Error]() As String
            Return "Error"
        End Function
        Public Shared Function ErrorInFileVersionString() As String
            Return "Error in file version string"
        End Function
        Public Shared Function ErrorInListString() As String
            Return "Error in list string"
        End Function
        Public Shared Function ErrorInVersionRequestString() As String
            Return "Error in version request string"
        End Function
        Public Shared Function ErrorInViewString() As String
            Return "Error in view string"
        End Function
        Public Shared Function ExcludeAttribute() As String
            Return "Hidden"
        End Function
        Public Shared Function Fields() As String
            Return "Fields"
        End Function
        Public Const FwdSlashChar As Char = "/"c
        Public Shared Function GeneralExceptionString() As String
            Return "General exception string"
        End Function
        Public Shared Function GenericList() As String
            Return "Custom List"
        End Function
        Public Shared Function GetAvailableTemplate() As String
            Return "Get available template"
        End Function
        Public Shared Function GetAvailableTemplateListException() As String
            Return "Get available template list exception"
        End Function
        Public Shared Function GetListByIdString() As String
            Return "Get list by id string"
        End Function
        Public Shared Function GetListByTitleString() As String
            Return "Get list by title string"
        End Function
        Public Shared Function IDString() As String
            Return "ID"
        End Function
        Public Shared Function InvalidCookie() As String
            Return "Invalid cookie"
        End Function
        Public Shared Function InvalidateCookieFolderString() As String
            Return "Invalidate cookie folder string"
        End Function
        Public Shared Function InvalidateCookieListString() As String
            Return "Invalidate cookie list string"
        End Function
        Public Shared Function InvalidateCookieListXmlString() As String
            Return "Invalidate cookie list xml string"
        End Function
        Public Shared Function InvalidateCookieSchemaString() As String
            Return "Invalidate cookie schema string"
        End Function
        Public Shared Function InvalidateCookieString() As String
            Return "Invalidate cookie string"
        End Function
        Public Shared Function Issues() As String
            Return "Issue Tracking"
        End Function
        Public Shared Function Item() As String
            Return "Item"
        End Function
        Public Shared Function KeyAttribute() As String
            Return "Key"
        End Function
        Public Shared Function Library() As String
            Return "Document Library"
        End Function
        Public Shared Function List() As String
            Return "List"
        End Function
        Public Shared Function ListElement() As String
            Return "List"
        End Function
        Public Shared Function ListTitle() As String
            Return "Title"
        End Function
        Public Shared Function Lists() As String
            Return "Lists"
        End Function
        Public Shared Function Message() As String
            Return "Message"
        End Function
        Public Shared Function ParentWebUrl() As String
            Return "ParentWebUrl"
        End Function
        Public Shared Function PermissionDeniedExceptionString() As String
            Return "Permission denied exception string"
        End Function
        Public Shared Function SchemaChildNode() As String
            Return "Fields"
        End Function
        Public Shared Function ServerRelative() As String
            Return "{0}{1}"
        End Function
        Public Shared Function Survey() As String
            Return "Survey"
        End Function
        Public Shared Function Tasks() As String
            Return "Tasks"
        End Function
        Public Shared Function TitleString() As String
            Return "Title string"
        End Function
        Public Shared Function Value() As String
            Return "Value"
        End Function
        Public Shared Function Web() As String
            Return "Web"
        End Function
        Public Const Zero As String = "0"
    End Class

    Friend NotInheritable Class TermSetsElementKeys
        Public Const ELEM_TermSets As String = "TermSets"
        Public Const TermSetsElementKeys_Filter As String = "Filter"
        Public Const TermSetsElementKeys_ID As String = "ID"
    End Class

    Friend NotInheritable Class ValidationProfile
        Public NotInheritable Class Constants
            Public Const category As String = "Validation"
        End Class
    End Class

    Friend NotInheritable Class WorkflowConstants
        Public Const ASSOCIATION_DATA As String = "AssociationData"
        Public Const CONTENT_ASSOCIATION_ID As String = "TemplateId"
        Public Const CREATED As String = "Created"
        Public Const DATE_SEPARATOR As String = "-"
        Public Const GET_WORKFLOW_RESPONSETAG As String = "wf"
        Public Const GET_WORKFLOW_RESPONSE_XMLNAMESPACE As String = "http://schemas.microsoft.com/sharepoint/soap/workflow/"
        Public Const ID As String = "Id"
        Public Const INSTANCEID As String = "InstanceId"
        Public Const INTERNAL_STATUS As String = "InternalState"
        Public Const ITEMGUID As String = "ItemGUID"
        Public Const ITEMIDBOOKMARK As String = "ItemId"
        Public Const LISTID As String = "ListId"
        Public Const META_DATA As String = "Metadata"
        Public Const MODIFIED As String = "Modified"
        Public Const NAME As String = "Name"
        Public Const NAMEVERSIONED As String = "Name"
        Public Const PARENT_WORKFLOWNODE_TAGNAME As String = "Workflows"
        Public Const SOAPBODYNODE_TAGNAME As String = "m"
        Public Const SOAPBODY_XMLNAMESPACE As String = "http://schemas.microsoft.com/sharepoint/soap/"
        Public Const SOAPENVELOPENODE_TAGNAME As String = "soap"
        Public Const SOAPENVELOPE_XMLNAMESPACE As String = "http://schemas.xmlsoap.org/soap/envelope/"
        Public Const TASKLISTID As String = "TaskListId"
        Public Const WF_ASSOC_DATA_XPATH As String = "//wf:TemplateData/wf:WorkflowTemplates"
        Public Const WF_INSTANCE_DATA_XPATH As String = "//wf:ActiveWorkflowsData/wf:Workflows"
        Public Const WORKFLOW_CORE_DATA_XPATH As String = "wf:Workflow"
    End Class

    Friend NotInheritable Class XmlElementKeys
        Public Const Attr_EntityNameSpace As String = "EntityNamespace"
        Public Const Attr_RelatedField As String = "RelatedField"
        Public Const Attr_SecondaryFieldNames As String = "SecondaryFieldBdcNames"
        Public Const Attr_SecondaryFieldsId As String = "SecondaryFieldWssNames"
        Public Const Attr_LobSystemInstanceID As String = "SystemInstance"
    End Class

End Namespace
