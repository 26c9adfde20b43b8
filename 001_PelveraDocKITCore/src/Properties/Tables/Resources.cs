// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Resources
    {
        internal const string AttachmentNameURLFormat = "Attachment name urlformat";
        internal const string AuditCat_Site_Fields = "Audit cat site fields";
        internal const string BLUE = "Blue";
        internal const string BLUE3 = "Blue3";
        internal const string BLUE4 = "Blue4";
        internal const string BLUE5 = "Blue5";
        internal const string BROWN = "Brown";
        internal const string BROWN1 = "Brown1";
        internal const string BuildingMigrationPackageFailed = "Building migration package failed";
        internal const string CATEGORYXLSXEXPORTER = "Categoryxlsxexporter";
        internal const string COLOR39 = "Color39";
        internal const string COLOR40 = "Color40";
        internal const string COLOR41 = "Color41";
        internal const string COLOR42 = "Color42";
        internal const string COLOR43 = "Color43";
        internal const string COLOR44 = "Color44";
        internal const string COLOR45 = "Color45";
        internal const string COLOR46 = "Color46";
        internal const string COLOR47 = "Color47";
        internal const string COLOR48 = "Color48";
        internal const string COLOR49 = "Color49";
        internal const string COLOR50 = "Color50";
        internal const string COLOR51 = "Color51";
        internal const string COLOR52 = "Color52";
        internal const string COLOR53 = "Color53";
        internal const string COLOR54 = "Color54";
        internal const string COLOR55 = "Color55";
        internal const string COLOR56 = "Color56";
        internal const string CYAN = "Cyan";
        internal const string CachedId = "Cached id";
        internal const string CategorySiteReplicator = "Category site replicator";
        internal const string Completed = "Completed";
        internal const string ContentTypeUrl = "Content type url";
        internal const string ContentTypeUrlSeperator = "Content type url seperator";
        internal const string Core_EvalRestrictorOpenFailure = "Core eval restrictor open failure";
        internal const string Core_Information_CoreProcessExited = "Core information core process exited";
        internal const string Core_Information_CoreProcessStarted = "Core information core process started";
        internal const string Core_Information_CreatingExecutives = "Core information creating executives";
        internal const string Core_Information_DataFileLoadFailure = "Core information data file load failure";
        internal const string Core_Information_NetCore_Settings = "Core information net core settings";
        internal const string Core_InsufficientLicense = "Core insufficient license";
        internal const string Core_LicenseExpired = "Core license expired";
        internal const string Core_SubJobPackageGeneratorDisabled_Warning = "Core sub job package generator disabled warning";
        internal const string Core_TargetCredentials_Text = "Core target credentials text";
        internal const string Critical = "Critical";
        internal const string D = "//m:properties";
        internal const string DARKGOLDENROD = "Darkgoldenrod";
        internal const string DefaultWeb = "Default web";
        internal const string DestinationPathRelativeFormat = "/{0}";
        internal const string DirectoryFailedDueToSyntaxError = "Directory failed due to syntax error";
        internal const string DockitActivityLogFileMissing = "Dockit activity log file missing";
        internal const string DynamicsSiteCloumnCreationErrored = "Dynamics site cloumn creation errored";
        internal const string EXCELEXPORT_INPROGRESS = "Excelexport inprogress";
        internal const string EXPORTSTATISTICS_SUMMARY = "Exportstatistics summary";
        internal const string EntryExit = "Entry exit";
        internal const string ErrorReplicatingSiteFieldsMsg = "Error replicating site fields msg";
        internal const string ErrorWhileDeterminingIfFieldIsDependentFieldOfTaxonomy = "Error while determining if field is dependent field of taxonomy";
        internal const string Error_EmptyField = "Error empty field";
        internal const string ExceptionWhileCrosscheckingMessage = "Exception while crosschecking message";
        internal const string FailedOperation = "Failed operation";
        internal const string FailureCaption = "Failure caption";
        internal const string FetchingTargetColumns = "Fetching target columns";
        internal const string FieldAddFieldFromXmlUrlTemplate = "{0}/_api/web/fields/CreateFieldAsXml";
        internal const string FieldNotCreatedErrorMessage = "Field not created error message";
        internal const string FileFailedDueToSyntaxError = "File failed due to syntax error";
        internal const string GRAY1 = "Gray1";
        internal const string GRAY2 = "Gray2";
        internal const string GREEN = "Green";
        internal const string GREEN10 = "Green10";
        internal const string GREEN4 = "Green4";
        internal const string GREEN5 = "Green5";
        internal const string GREEN6 = "Green6";
        internal const string GREEN7 = "Green7";
        internal const string GREEN8 = "Green8";
        internal const string GREEN9 = "Green9";
        internal static class Global
        {
            internal const string BaseType = "Base type";
            internal const string ChosenChoices = "Chosen choices";
            internal const string ColumnsCouldntBeMapped = "Columns couldnt be mapped";
            internal const string Custom = "Custom";
            internal const string Editable = "Editable";
            internal const string ErrorInCachingField = "Error in caching field";
            internal const string ErrorOccuredDuringReadingContentTypes = "Error occured during reading content types";
            internal const string ErrorWhenTryingToFetchMetadata = "Error when trying to fetch metadata";
            internal const string ErrorWhenUpdatingChoiceField = "Error when updating choice field";
            internal const string ErrorWhenUpdatingChoiceFields = "Error when updating choice fields";
            internal const string FieldMappingDetails = "Field mapping details";
            internal const string Hidden = "Hidden";
            internal const string ListRefreshFailed = "List refresh failed";
            internal const string Mapped = "Mapped";
            internal const string MappingMessageFormat = "Mapping message format";
            internal const string NotMapped = "Not mapped";
            internal const string ReadOnly = "Read only";
            internal const string RelatedFieldSkipped = "Related field skipped";
            internal const string SharePointColumnTitle = "Title";
            internal const string SharePointCreatedByColumn = "Created By";
            internal const string SharePointModifiedByColumn = "Modified By";
            internal const string SuccessfullyUpdatedChoiceField = "Successfully updated choice field";
            internal const string Text = "BusinessData";
            internal const string UnableToCacheFormDigest = "Unable to cache form digest";
            internal const string UnableToIdentifyRelatedFields = "Unable to identify related fields";
            internal const string UnableToMountList = "Unable to mount list";
            internal const string UnableToUpdateExistingView = "Unable to update existing view";
            internal const string Visible = "Visible";
        }
        internal const string GroupDockitSiteColumns = "Group dockit site columns";
        internal const string LIGHTBLUE = "Lightblue";
        internal const string ListMetadataFieldTitleUpdateException = "List metadata field title update exception";
        internal const string ListMetadataReplicationErrorMessage = "List metadata replication error message";
        internal const string ListMetadataUpdateErrorMessage = "List metadata update error message";
        internal const string LoadMethod = "Load method";
        internal const string LookupField = "LookupField";
        internal const string LookupListDataJSON = "Lookup list data json";
        internal const string MetadataErrorOccuredMessageEnding = "Metadata error occured message ending";
        internal const string MethodCallerReplicateSiteContentTypes = "Method caller replicate site content types";
        internal const string MethodCallerReplicateSiteFields = "Method caller replicate site fields";
        internal const string MicrosoftSharePointClientTaxonomyTaxonomyField = "Microsoft share point client taxonomy taxonomy field";
        internal const string MigrationPacketGenerationFailedDueToNetworkProblem = "Migration packet generation failed due to network problem";
        internal const string NUMBERFORMAT_2 = "1048576";
        internal const string NUMBERFORMAT_4 = "Numberformat";
        internal const string ORANGE = "Orange";
        internal const string ORANGEACCENT1 = "Orangeaccent1";
        internal const string ORANGEACCENT2 = "Orangeaccent2";
        internal const string ORCHID = "Orchid";
        internal const string ORCHID1 = "Orchid1";
        internal const string ORCHID2 = "Orchid2";
        internal const string Obj_dir_settingsConfigurationObjects = "Obj dir settings configuration objects";
        internal const string Obj_dir_settingsWebTemplateObjects = "Obj dir settings web template objects";
        internal const string OperationStillRunningOrLogNotYetAvailable = "Operation still running or log not yet available";
        internal const string PALEGREEN = "Palegreen";
        internal const string PALEGREEN1 = "Palegreen1";
        internal const string PALEGREEN2 = "Palegreen2";
        internal const string PINK = "Pink";
        internal const string PINK1 = "Pink1";
        internal const string PINK2 = "Pink2";
        internal const string PURPLE = "Purple";
        internal const string PUpdateMethod = "Pupdate method";
        internal const string ParserIsNotOpenExceptionMessage = "Parser is not open exception message";
        internal static class Pelvera
        {
            internal static class DocKIT
            {
                internal static class Core
                {
                    internal static class LogData
                    {
                        internal const string s_1460 = "S";
                        internal const string s_171 = "S";
                        internal const string s_2518 = "S";
                        internal const string s_2897 = "S";
                        internal const string s_3020 = "S";
                        internal const string s_3210 = "S";
                        internal const string s_3214 = "S";
                        internal const string s_3218 = "S";
                        internal const string s_3219 = "S";
                        internal const string s_3220 = "S";
                        internal const string s_3221 = "S";
                        internal const string s_421 = "S";
                        internal const string s_915 = "S";
                    }
                }
            }
        }
        internal const string RED = "Red";
        internal const string RED1 = "Red1";
        internal const string Redist = "Redist";
        internal const string Redist_JobGUIThreadException = "Redist job guithread exception";
        internal const string Redist_Job_AzureFreeStorageFailure_Solution = "Redist job azure free storage failure solution";
        internal const string Redist_Job_ContextAuthenticationFailure = "Redist job context authentication failure";
        internal const string Redist_Job_CreatingExecutivesFailure = "Redist job creating executives failure";
        internal const string Redist_Job_CreatingExecutivesSuccess = "Redist job creating executives success";
        internal const string Redist_Job_FileNotFound = "Redist job file not found";
        internal const string Redist_Job_GetExecutionInterface = "Redist job get execution interface";
        internal const string Redist_Job_GetExecutionInterface_EmptyCollection = "Redist job get execution interface empty collection";
        internal const string Redist_Job_GetExecutionInterface_NoClient = "Redist job get execution interface no client";
        internal const string Redist_Job_GetExecutionInterface_NoTargetContext = "Redist job get execution interface no target context";
        internal const string Redist_Job_GetExecutionInterface_NotAdmin = "Redist job get execution interface not admin";
        internal const string Redist_Job_UserInteractiveCheckFailure = "Redist job user interactive check failure";
        internal const string ReplicatedToTargetReferenceOnly = "Replicated to target reference only";
        internal const string ReplicationAction = "Replication action";
        internal const string ReplicationCompleted = "Replication completed";
        internal const string ReplicationError = "Replication error";
        internal const string ReplicationFailed = "Replication failed";
        internal const string ReplicationFailedForField = "Replication failed for field";
        internal const string ReplicationRetry = "Replication retry";
        internal const string ReplicatorCancelled = "Replicator cancelled";
        internal static class ResourceManager
        {
            internal const string FILE_InvalidFormatError = "File invalid format error";
            internal const string INVALID_SHEET = "The sheet {0} is not valid.";
            internal const string SHEET_NOT_AVAILABLE = "The sheet {0} is not available.";
        }
        internal const string RetryingFieldCreationWithSchmaXml = "Retrying field creation with schma xml";
        internal const string SPMConvertNoValidTermFound = "Spmconvert no valid term found";
        internal const string SPMExternalDataCreateContext = "Spmexternal data create context";
        internal const string SPMExternalDataFindEntity = "Spmexternal data find entity";
        internal const string SPMExternalDataNotFound = "Spmexternal data not found";
        internal const string SPMExternalDataRenderer = "Spmexternal data renderer";
        internal const string SPMExternalDataRendererContext = "Spmexternal data renderer context";
        internal const string SPMExternalDataSecondaryField = "Spmexternal data secondary field";
        internal const string SPMIPCollectedResult = "Spmipcollected result";
        internal const string SPMIPCollectingData = "Spmipcollecting data";
        internal const string SPMISPContentTypeRendererGetKeyResult = "Spmispcontent type renderer get key result";
        internal const string SPMInterpreterFailedMultiValueSingle = "Spminterpreter failed multi value single";
        internal const string SPMRenderFillInChoiceSuccess = "Spmrender fill in choice success";
        internal const string SPMRenderMetadataLabelValue = "Spmrender metadata label value";
        internal const string SPMRenderMetadataPipeValue = "Spmrender metadata pipe value";
        internal const string SPMRenderMetadataRawValue = "Spmrender metadata raw value";
        internal const string SPMRenderMetadataValueNotFound = "Spmrender metadata value not found";
        internal const string SPMRenderRender = "Spmrender render";
        internal const string SPMRenderRenderKeywordStuckUp = "Spmrender render keyword stuck up";
        internal const string SPMRenderRenderKeywordStuckUpExceptionValue = "Spmrender render keyword stuck up exception value";
        internal const string SPMRenderRenderKeywordStuckUpKeyword = "Spmrender render keyword stuck up keyword";
        internal const string SPMRenderRenderMetadataLookupBegin = "Spmrender render metadata lookup begin";
        internal const string SPMRenderRenderSingleFillValueInvalid = "Spmrender render single fill value invalid";
        internal const string SPMRenderRenderSingleFillValueInvalidException = "Spmrender render single fill value invalid exception";
        internal const string SPMRenderRenderTerm = "Spmrender render term";
        internal const string SPMetadataObjectIDPropertyName = "Spmetadata object idproperty name";
        internal const string SPTermByValueQuery = "Spterm by value query";
        internal const string SPTermByValueQueryForLabelPath = "Spterm by value query for label path";
        internal const string SPTermSetPath = "Spterm set path";
        internal const string SharePointOnlineServerDestinationTermByPathConuration = "Share point online server destination term by path conuration";
        internal const string SharePointOnlineServerDestinationTermConuration = "Share point online server destination term conuration";
        internal const string Skipped = "Skipped";
        internal const string SkippingAddFieldFromXMLSchemaException = "Skipping add field from xmlschema exception";
        internal const string StatisticsFileReadError = "Statistics file read error";
        internal const string StatusCommon = "Status common";
        internal const string StatusObjectExists = "Status object exists";
        internal const string TEAL = "Teal";
        internal const string TargetAlreadyContainsField = "Target already contains field";
        internal const string TaxonomyFieldCastMethod = "Taxonomy field cast method";
        internal const string TaxonomyOperationFailed = "Taxonomy operation failed";
        internal const string TaxonomyParentSearchError = "Taxonomy parent search error";
        internal const string TaxonomySiteColumnLinkInformation = "Taxonomy site column link information";
        internal const string TaxonomySiteColumnLinkWebInformation = "Taxonomy site column link web information";
        internal const string TermGroupDetails = "Term group details";
        internal const string TermNotAvailableErrorMessage = "Term not available error message";
        internal const string TermSetProcessDetails = "Term set process details";
        internal const string TermStoreDetails = "Term store details";
        internal static class Text
        {
            internal const string ForwardSlash = "Forward slash";
            internal const string MsOnlineLoginFailed = "Ms online login failed";
            internal const string MsOnlineLoginFailedHint = "Ms online login failed hint";
            internal const string RelativeWebServicesAsmx = "Relative web services asmx";
            internal const string RelativeWebUrlXPath = "Relative web url xpath";
            internal const string SharePointContext = "Share point context";
            internal const string WebPathIndicator = "Web path indicator";
        }
        internal const string TheGivenTermSetGUID = "The given term set guid";
        internal const string TheTargetAlreadyContainsTheColumn = "The target already contains the column";
        internal const string UnauthorizedKeywordException = "Unauthorized keyword exception";
        internal static class UxResources
        {
            internal const string CAMLGetVersionIDByLookupField = "Camlget version idby lookup field";
            internal const string MsgLobFieldMissingIdentifier = "Msg lob field missing identifier";
            internal const string MsgLobInstanceNotFound = "Msg lob instance not found";
            internal const string MsgLogFieldNotPopulated = "Msg log field not populated";
            internal const string MsgNotFountItemInLookup = "Msg not fount item in lookup";
            internal const string MsgPopulateFieldLookupValues = "Looking up the value {3} in the field {2} of the list {1} on the web {0}";
            internal const string MsgRetriveFieldValue = "The value {3} in the field {2} of the list {1} on the web {0} is the item {4}";
            internal const string MsgSPFieldNotPopulated = "Msg spfield not populated";
            internal const string MsgSharePointMetadataInterpreter_LookupFieldCrossSite = "Msg share point metadata interpreter lookup field cross site";
            internal const string MsgSharePointMetadataInterpreter_LookupValidationAggregateException = "Msg share point metadata interpreter lookup validation aggregate exception";
            internal const string MsgSharePointMetadataInterpreter_LookupValidationException = "Msg share point metadata interpreter lookup validation exception";
            internal const string MsgSharePointMetadataInterpreter_MissingLookupItem = "Msg share point metadata interpreter missing lookup item";
            internal const string MsgSharePointMetadataInterpreter_UnableToValidateLookup = "Msg share point metadata interpreter unable to validate lookup";
            internal const string MsgUnableGetLobItem = "Msg unable get lob item";
            internal const string MsgUnableGetLobItemByValue = "Msg unable get lob item by value";
            internal const string MsgUnableGetLobItemError = "Msg unable get lob item error";
            internal const string MsgUnableGetLookupByRowValue = "Msg unable get lookup by row value";
            internal const string StrLobInstanceKeyPropertyName = "Str lob instance key property name";
            internal const string StrLobInstanceKeyPropertyValue = "Str lob instance key property value";
            internal const string TitleSPMetadataInterpreter = "Title spmetadata interpreter";
            internal const string XPathRowID = "Xpath row id";
        }
        internal const string VIOLET = "Violet";
        internal const string VIOLET1 = "Violet1";
        internal const string ValidationMessageAttribute = "Message";
        internal static class Views
        {
            internal static class DMSSettings
            {
                internal static class DMSSettingsMigrationHelperPage
                {
                    internal const string OpenFilel_78 = "Open filel";
                    internal const string OpenFilel_79 = "Open filel";
                    internal const string OpenFilel_80 = "Open filel";
                    internal const string OpenFilel_81 = "Open filel";
                    internal const string OpenFilel_82 = "Open filel";
                    internal const string OpenFilel_83 = "Open filel";
                    internal const string OpenFilel_84 = "Open filel";
                    internal const string OpenFilel_85 = "Open filel";
                    internal const string OpenFilel_86 = "Open filel";
                    internal const string OpenFilel_87 = "Open filel";
                    internal const string OpenFilel_88 = "Open filel";
                    internal const string WriteActivity_1456 = "Write activity";
                }
            }
            internal static class Popup
            {
                internal static class AssociateRule
                {
                    internal const string ms_cer = "Ms cer";
                }
            }
            internal static class Tabbar
            {
                internal static class StartUpActivityList
                {
                    internal const string ms_cey = "Ms cey";
                    internal const string ms_cez = "Ms cez";
                }
            }
        }
        internal const string WSSXMLPath = "Wssxmlpath";
        internal const string WSSXMLTermLabel = "Wssxmlterm label";
        internal const string WSSXMLTermPath = "Wssxmlterm path";
        internal const string Warning_MockRunEnabled = "Warning mock run enabled";
        internal const string XLSXEXPORTER_CREATEEXCELDOCUMENT = "Xlsxexporter createexceldocument";
        internal const string XLSXEXPORTER_GETCOLUMNADDRESS = "Xlsxexporter getcolumnaddress";
        internal const string YELLOW = "Yellow";
    }
}
