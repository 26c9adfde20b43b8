namespace App
{
			/// <summary>
			/// Accessors the web service calls that the packed table of ResourceStrings.cs does not hold. Their
			/// slice of the table is absent, so each returns an empty string.
			/// </summary>
			internal sealed partial class ResourceStrings
			{
				internal static string ADsPathErrorPrefix() => string.Empty;
				internal static string AlertListErrorPrefix() => string.Empty;
				internal static string AlertMergedSuffix() => string.Empty;
				internal static string AlertReplacedSuffix() => string.Empty;
				internal static string AlertSkippedSuffix() => string.Empty;
				internal static string AlertTemplateErrorPrefix() => string.Empty;
				internal static string AlertTemplateNotFoundInfix() => string.Empty;
				internal static string AlertTemplateNotFoundSuffix() => string.Empty;
				internal static string AlertTitleSeparator() => string.Empty;
				internal static string AlertUpdateErrorInfix() => string.Empty;
				internal static string AlertUserErrorInfix() => string.Empty;
				internal static string AutoPublishErrorPrefix() => string.Empty;
				internal static string AutoPublishUnsafeErrorPrefix() => string.Empty;
				internal static string BdcFiltersErrorPrefix() => string.Empty;
				internal static string BlockedFileTypesErrorPrefix() => string.Empty;
				internal static string CreateAlertsErrorPrefix() => string.Empty;
				internal static string CreateTermErrorInfix() => string.Empty;
				internal static string CreateTermErrorPrefix() => string.Empty;
				internal static string CreatedByFieldName() => string.Empty;
				internal static string CreatedFieldName() => string.Empty;
				internal static string DiscussionLastUpdatedFieldName() => string.Empty;
				internal static string DocumentIdErrorPrefix() => string.Empty;
				internal static string DocumentSetCreateErrorPrefix() => string.Empty;
				internal static string DocumentSetErrorPrefix() => string.Empty;
				internal static string DocumentSetNotFoundMessage() => string.Empty;
				internal static string DocumentSetVersionErrorPrefix() => string.Empty;
				internal static string DropOffLibraryErrorPrefix() => string.Empty;
				internal static string EntityInstanceNotFoundMessage() => string.Empty;
				internal static string ErrorSuffix() => string.Empty;
				internal static string ExternalContentTypeErrorPrefix() => string.Empty;
				internal static string FeatureDefinitionsErrorPrefix() => string.Empty;
				internal static string FeatureMessageSuffix() => string.Empty;
				internal static string FeatureNotFoundPrefix() => string.Empty;
				internal static string FeatureScopePrefix() => string.Empty;
				internal static string FieldElementName() => string.Empty;
				internal static string FieldNameAttribute() => string.Empty;
				internal static string FileNotCheckedOutMessage() => string.Empty;
				internal static string FileNotFoundMessage() => string.Empty;
				internal static string FindSpecificErrorPrefix() => string.Empty;
				internal static string FinderViewName() => string.Empty;
				internal static string FolderErrorPrefix() => string.Empty;
				internal static string FolderNotFoundMessage() => string.Empty;
				internal static string GlobalAudiencesErrorPrefix() => string.Empty;
				internal static string HiddenFeaturePrefix() => string.Empty;
				internal static string IdentifierCountMismatchMessage() => string.Empty;
				internal static string IdentifierNamePrefix() => string.Empty;
				internal static string InvalidServiceParityMessage() => string.Empty;
				internal static string InvalidServiceVersionMessage() => string.Empty;
				internal static string LineSeparator() => string.Empty;
				internal static string ListItemMetadataErrorPrefix() => string.Empty;
				internal static string ListItemNotFoundMessage() => string.Empty;
				internal static string ListNotFoundMessage() => string.Empty;
				internal static string LobRecordErrorPrefix() => string.Empty;
				internal static string LobSystemNameFilter() => string.Empty;
				internal static string MaximumUploadSizeErrorPrefix() => string.Empty;
				internal static string MeetingCancelFieldName() => string.Empty;
				internal static string MeetingInstanceMarker() => string.Empty;
				internal static string MeetingInstanceSeparator() => string.Empty;
				internal static string MeetingLinkFieldName() => string.Empty;
				internal static string MeetingSeriesListName() => string.Empty;
				internal static string MissingServiceHeaderMessage() => string.Empty;
				internal static string ModifiedByFieldName() => string.Empty;
				internal static string ModifiedFieldName() => string.Empty;
				internal static string PublishLevelFieldName() => string.Empty;
				internal static string ReplaceLinksErrorPrefix() => string.Empty;
				internal static string ReplaceLinksWebErrorPrefix() => string.Empty;
				internal static string RootWebUrl() => string.Empty;
				internal static string RoutingDestinationErrorPrefix() => string.Empty;
				internal static string SaveListItemErrorPrefix() => string.Empty;
				internal static string ServiceContextErrorPrefix() => string.Empty;
				internal static string SetMaximumUploadSizeErrorPrefix() => string.Empty;
				internal static string SiteCollectionErrorPrefix() => string.Empty;
				internal static string SiteErrorPrefix() => string.Empty;
				internal static string SolutionErrorInfix() => string.Empty;
				internal static string SolutionUploadErrorPrefix() => string.Empty;
				internal static string SolutionsErrorPrefix() => string.Empty;
				internal static string SpecificFinderNotFoundMessage() => string.Empty;
				internal static string SupportedServiceVersion1() => string.Empty;
				internal static string SupportedServiceVersion2() => string.Empty;
				internal static string SupportedServiceVersion3() => string.Empty;
				internal static string TaxonomyFieldErrorPrefix() => string.Empty;
				internal static string TermErrorPrefix() => string.Empty;
				internal static string TermPathSeparator() => string.Empty;
				internal static string TitleFieldName() => string.Empty;
				internal static string UpdateListItemErrorPrefix() => string.Empty;
				internal static string UpdateSystemDatesErrorPrefix() => string.Empty;
				internal static string UpdateSystemMetadataErrorPrefix() => string.Empty;
				internal static string UpdateSystemUsersErrorPrefix() => string.Empty;
				internal static string VersionMetadataErrorPrefix() => string.Empty;
				internal static string VersionsErrorPrefix() => string.Empty;
				internal static string WebErrorPrefix() => string.Empty;
			}
}
