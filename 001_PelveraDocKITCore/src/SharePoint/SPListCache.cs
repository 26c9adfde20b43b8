/*
 * Caches one SharePoint list's schema for a migration job. MountAsync must run first: it fetches
 * the list row, a second schema row, the fields and the content types through the shared
 * SPOnlineClaimsContext, and the list properties read those XPath rows on every access. MapColumns
 * then fills MappedColumns, pairing cached target fields with a MetadataSource. The pairs come
 * either from user column settings or, for on-premises jobs, from fields picked automatically by
 * IsMappableField. List templates, the unique-permission check and the user-domain mapping file
 * load lazily on first access. UpdateListView and UpdateChoiceFieldsAsync write back to the server
 * and log failures instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using System.Net.Http;
using System.Text;
using Newtonsoft.Json;
using Pelvera.DocKIT.UX.View;
using System.Text.RegularExpressions;
using System.Linq;
using System.Threading.Tasks;
using System.Threading;
using System.IO;
using System.Net.Http.Headers;
using Pelvera.DocKIT;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPListCache : IListSettings
    {
        #region [SPList Template cache structure]

        /// <summary>
        /// Holds one row of the web's list-template query as plain public fields, built by
        /// CacheListTemplates.
        /// </summary>
        public sealed class SPListTemplateCache
        {
            #region Constructor(s)
            
            /// <summary>
            /// Reads nine child elements of a single template row: the string values through
            /// GetNodeValueOrEmpty and the flags through XPathNavigator.ValueAsBoolean, each
            /// resolved with the context's default namespace table.
            /// </summary>
            public SPListTemplateCache(XPathNavigator template)
            {
                this.Name = template.SelectSingleNode(SPSchemaConstants.Name, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.Name)).GetNodeValueOrEmpty();
                this.InternalName = template.SelectSingleNode(SPSchemaConstants.InternalName, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.InternalName)).GetNodeValueOrEmpty();
                this.Description = template.SelectSingleNode(SPSchemaConstants.Description, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.Description)).GetNodeValueOrEmpty();
                this.ImageUrl = template.SelectSingleNode(SPSchemaConstants.ImageUrl, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.ImageUrl)).GetNodeValueOrEmpty();
                this.OnQuickLaunch = template.SelectSingleNode(SPSchemaConstants.OnQuickLaunch, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.OnQuickLaunch)).ValueAsBoolean;
                this.IsCustomTemplate = template.SelectSingleNode(SPSchemaConstants.IsCustomTemplate, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.IsCustomTemplate)).ValueAsBoolean;
                this.Unique = template.SelectSingleNode(SPSchemaConstants.Unique, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.Unique)).ValueAsBoolean;
                this.AllowsFolderCreation = template.SelectSingleNode(SPSchemaConstants.AllowFolderCreation, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.AllowsFolderCreation)).ValueAsBoolean;
                this.Hidden = template.SelectSingleNode(SPSchemaConstants.Hidden, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.Hidden)).ValueAsBoolean;
            }

            #endregion

            #region Fields

            public bool IsCustomTemplate;
            public bool Unique;
            public bool OnQuickLaunch;
            public bool AllowsFolderCreation;
            public bool Hidden;
            /// <summary>
            /// ListTemplateTypeKind, BaseType and FeatureId are not assigned by the constructor, so
            /// they stay at 0, 0 and Guid.Empty unless something else sets them.
            /// </summary>
            public Int32 ListTemplateTypeKind;
            public Int32 BaseType;
            public Guid FeatureId;
            public String ImageUrl;
            public String Description;
            public String InternalName;
            public String Name;

            #endregion
        }
        #endregion

        #region Private Members
       
        /// <summary>
        /// Row returned by the ListQuery request in MountAsync. It backs most list properties
        /// below, so those properties can only be read after a successful mount.
        /// </summary>
        private XPathNavigator _cachedListInformation;
        /// <summary>
        /// Row returned by the NewFieldSchemaQuery request in MountAsync. It is read only by
        /// ServerRelativeUrl.
        /// </summary>
        private XPathNavigator _selectedListInformation;
        /// <summary>
        /// Both lazy members are created with PublicationOnly, so concurrent first readers may each
        /// start the request, but one result is kept and handed out afterwards.
        /// </summary>
        private readonly AsyncLazy<Boolean> _uniquePermissionCheck;
        private readonly AsyncLazy<List<SPListTemplateCache>> _listTemplate;
        private readonly SPOnlineClaimsContext _spOnlineClaimsContext;
        private readonly SPWebCache _parentWeb;
        private readonly Guid _id;
        /// <summary>
        /// The mapping file is read from disk on the first MappedUsers access. A null result for a
        /// missing file is cached too, so a file created later is not picked up by this instance.
        /// </summary>
        private readonly Lazy<UserDomainMappings> _mappedUsers;

        /// <summary>
        /// Built-in fields that IsMappableField accepts even when hidden or read-only, compared
        /// case-insensitively by internal name.
        /// </summary>
        private static List<String> SystemFieldNames = new List<String>()
        {
            SPBuiltInFieldId.DocumentId,
            SPBuiltInFieldId.DocumentIdUrl,
            SPBuiltInFieldId.DocumentIdPersistId,
            SPBuiltInFieldId.FileRef,
            SPBuiltInFieldId.Created,
            SPBuiltInFieldId.Modified,
            SPBuiltInFieldId.Editor,
            SPBuiltInFieldId.Author,
            SPBuiltInFieldId.ContentType,
            SPBuiltInFieldId.FileDirRef,
            SPBuiltInFieldId.CheckoutUser,
            SPBuiltInFieldId.CheckinComment,
            SPBuiltInFieldId.ModerationStatus,
            SPBuiltInFieldId.ModerationComments,
            SPBuiltInFieldId.UIVersionString,
            SPBuiltInFieldId.Description,
            SPBuiltInFieldId.Title,
            SPBuiltInFieldId.Keywords
        };

        /// <summary>
        /// Consulted only when the parent list is a document library, with a case-sensitive
        /// Contains. A match returns true before the hidden-group test runs, but after the
        /// document-id exclusion.
        /// </summary>
        private static readonly List<String> LibraryFieldNames = new List<String>()
        {
            SPBuiltInFieldId.FileSizeDisplay,
            SPBuiltInFieldId.CreatedBy,
            SPBuiltInFieldId.ModifiedBy,
            SPBuiltInFieldId.DocConcurrencyNumber,
            SPBuiltInFieldId.ParentVersionString,
            SPBuiltInFieldId.ParentLeafName,
            SPBuiltInFieldId.TemplateUrl,
            SPBuiltInFieldId.ProgId,
            SPBuiltInFieldId.VirusStatus,
            SPBuiltInFieldId.HtmlFileType,
            SPBuiltInFieldId.EncodedAbsUrl,
            SPBuiltInFieldId.ServerUrl,
            SPBuiltInFieldId.IsCheckedoutToLocal
        };

        /// <summary>
        /// Consulted last in IsMappableField and only for event lists, compared case-insensitively.
        /// </summary>
        private static readonly List<String> EventFieldNames = new List<String>()
        {
            SPBuiltInFieldId.EventDate,
            SPBuiltInFieldId.EndDate,
            SPBuiltInFieldId.AllDayEvent,
            SPBuiltInFieldId.Recurrence,
            SPBuiltInFieldId.RecurrenceData,
            SPBuiltInFieldId.EventType,
            SPBuiltInFieldId.TimeZone,
            SPBuiltInFieldId.XMLTZone,
            SPBuiltInFieldId.MasterSeriesItemID,
            SPBuiltInFieldId.RecurrenceID,
            SPBuiltInFieldId.UID
        };

        #endregion

        #region Constructor(s)

        /// <summary>
        /// Only stores references and prepares empty state. Nothing is fetched here, so lookups on
        /// an unmounted cache return null from empty lists rather than failing.
        /// </summary>
        public SPListCache(SPOnlineClaimsContext context, SPWebCache parentWeb, Guid listID)
        {
            _spOnlineClaimsContext = context;
            _parentWeb = parentWeb;
            _id = listID;

            CachedFields = new List<SPFieldCache>();
            CachedContentTypes = new List<SPContentTypeCache>();
            MappedColumns = new Dictionary<SPFieldCache, MetadataSource>();
            MappingMessage = string.Empty;

            // GetMappedUsers runs at most once, when MappedUsers is first read; Lazy<T> built from
            // a factory alone is thread-safe in its default mode.
            _mappedUsers = new Lazy<UserDomainMappings>(() => GetMappedUsers());

            // Neither request is sent until HasUniquePermission or ListTemplates is first read.
            _uniquePermissionCheck = new AsyncLazy<bool>(() => UniquePermissionCheck(), LazyThreadSafetyMode.PublicationOnly);
            _listTemplate = new AsyncLazy<List<SPListTemplateCache>>(() => CacheListTemplates(), LazyThreadSafetyMode.PublicationOnly);
        }

        #endregion
        #region Private Member(s)

        /// <summary>
        /// Sends the template query for the parent web and turns every returned row into an
        /// SPListTemplateCache, keeping server order. No rows give an empty list.
        /// </summary>
        private async System.Threading.Tasks.Task<List<SPListTemplateCache>> CacheListTemplates()
        {
            // TrimEnd keeps the formatted query from getting a double slash; for example
            // "/sites/hr/" becomes "/sites/hr".
            var queryString = string.Format(SPSchemaConstants.ListTemplateQuery, _parentWeb.ServerRelativeUrl.TrimEnd('/'));
            var templateFragment = await _spOnlineClaimsContext.GetDocumentAsync(queryString, true);
            var templateListNavigator = templateFragment.CreateNavigator().Select(SPSchemaConstants.Row, SPOnlineClaimsContext.DefaultNamespaces);
            var templates = new List<SPListTemplateCache>();

            foreach (XPathNavigator template in templateListNavigator)
            {
                templates.Add(new SPListTemplateCache(template));
            }
            return templates;
        }
        /// <summary>
        /// Asks the server for the role-check query of this list and compares the returned Id with
        /// this list's id.
        /// </summary>
        private async System.Threading.Tasks.Task<Boolean> UniquePermissionCheck()
        {
            System.Xml.XPath.XPathDocument roleDocument = await _spOnlineClaimsContext.GetDocumentAsync(
                string.Format(SPSchemaConstants.UniqueRoleCheckQuery, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _id), true);
            var roleNavigator = roleDocument.CreateNavigator();
            // A match means the query returned this list's own Id, which is reported as unique
            // permissions; any other Id gives false.
            if (new Guid(roleNavigator.SelectSingleNode(SPSchemaConstants.Id, SPOnlineClaimsContext.DefaultNamespaces).Value) == _id)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Loads everything the list properties, field lookups and MapColumns depend on. Fields and
        /// content types are appended to the existing lists, so calling this again adds to what an
        /// earlier mount cached. Any failure ends in an ApplicationException after logging.
        /// </summary>
        public async System.Threading.Tasks.Task MountAsync()
        {
            var mounted = false;
            try
            {
                // The two row requests are started without awaiting, so they run on the server
                // alongside the field and content-type caching below.
                var fieldDocumentTask = _spOnlineClaimsContext.GetDocumentAsync(
                    string.Format(SPSchemaConstants.ListQuery,
                        _parentWeb.ServerRelativeUrl.TrimEnd('/'), _id), true);
                var fieldMappingRequest = _spOnlineClaimsContext.GetDocumentAsync(
                    string.Format(SPSchemaConstants.NewFieldSchemaQuery, 
                        _parentWeb.ServerRelativeUrl.TrimEnd('/'), _id), true);
                // Each cache task catches its own errors and reports success as a bool, so WhenAll
                // here yields one flag per task rather than throwing.
                var cacheResults = await Task.WhenAll(
                    CacheFields(), 
                    CacheContentTypes()).ConfigureAwait(false);
                // The row requests are awaited before the flag check, so an HTTP failure on them
                // surfaces here even when caching also failed.
                await Task.WhenAll(fieldDocumentTask, fieldMappingRequest).ConfigureAwait(false);
                // A false flag raises InvalidOperationException, which the general catch below
                // logs before the final ApplicationException replaces it.
                if (cacheResults.Contains(false))
                    throw new InvalidOperationException(string.Format(Resources.Global.UnableToMountList, _id));

                var document = fieldDocumentTask.Result.CreateNavigator();
                _cachedListInformation = document.SelectSingleNode(SPSchemaConstants.Row, SPOnlineClaimsContext.DefaultNamespaces);

                var updatedDocument = fieldMappingRequest.Result.CreateNavigator();
                _selectedListInformation = updatedDocument.SelectSingleNode(SPSchemaConstants.Row, SPOnlineClaimsContext.DefaultNamespaces);
                mounted = true;
            }
            catch (AggregateException exception)
            {
                // Inner HTTP errors are logged and every inner exception is marked handled, so
                // Handle rethrows nothing and control reaches the mounted check.
                exception.Handle(innerException =>
                {
                    if (innerException is HttpRequestException)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ListRefreshFailed, innerException.Message);

                    return true;
                });
            }
            catch (Exception exception)
            {
                // Logs only the message. The exception is not rethrown here; the mounted check
                // below turns it into ApplicationException.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ListRefreshFailed, exception.Message);
            }

            // mounted is set only after both rows are assigned, so reaching here unmounted means
            // at least one step above threw.
            if (!mounted)
                throw new ApplicationException(string.Format(Resources.Global.UnableToMountList, _id));
        }
    

        /// <summary>
        /// Fills CachedContentTypes from the content-type query and returns false if either the
        /// request or any single row failed.
        /// </summary>
        private async System.Threading.Tasks.Task<Boolean> CacheContentTypes()
        {
            var succeeded = true;
            try
            {
                // A failure of the request or of selecting rows lands in the outer catch. In that
                // case no content type is added.
                var contentTypeFragment = await _spOnlineClaimsContext.GetDocumentAsync(string.Format(SPSchemaConstants.ContentTypeQuery, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _id), true);
                var contentTypeNavigator = contentTypeFragment.CreateNavigator().Select(SPSchemaConstants.Row, SPOnlineClaimsContext.DefaultNamespaces);
                foreach (XPathNavigator contetnTypeItem in contentTypeNavigator)
                {
                    try
                    {
                        // A bad content-type row is logged and skipped while the remaining rows
                        // are still cached. The false result is returned, and MountAsync then
                        // leaves the list unmounted.
                        CachedContentTypes.Add(new SPContentTypeCache(this, contetnTypeItem));
                    }

                    catch (Exception ex)
                    {
                        succeeded = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorOccuredDuringReadingContentTypes, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                succeeded = false;
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorOccuredDuringReadingContentTypes, ex.Message);
            }
            return succeeded;
        }

        /// <summary>
        /// [GetColumn By GID]
        /// Get the Column for the specified Id
        /// </summary>
        /// <param name="fieldId">
        /// </param>
        public SPFieldCache GetFieldById(string fieldId)
        {
            // Exact, case-sensitive match on ID. Returns the first field found, or null when
            // nothing matches or the list is not mounted.
            return CachedFields.FirstOrDefault(item => item.ID == fieldId);
        }

        /// <summary>
        /// [GetColumn By Column Name]
        /// Get the Column for the specified InternalName
        /// </summary>
        /// <param name="internalName">
        /// </param>
        public SPFieldCache GetFieldByInternalName(string internalName)
        {
            // Same lookup as GetFieldById but on InternalName, also case-sensitive.
            return CachedFields.FirstOrDefault(item => item.InternalName == internalName);
        }
        /// <summary>
        /// Fills CachedFields from the field query and returns false if the request failed or any
        /// row could not be turned into an SPFieldCache.
        /// </summary>
        private async System.Threading.Tasks.Task<Boolean> CacheFields()
        {
            var succeeded = true;
            try
            {
                // The raw field document is kept in FieldsDocument for other callers, and it is
                // assigned before the row loop. If a row fails, the document stays set.
                FieldsDocument = await _spOnlineClaimsContext.GetDocumentAsync(string.Format(SPSchemaConstants.FieldListQuery, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _id), true).ConfigureAwait(false);
                var fieldNavigator = FieldsDocument.CreateNavigator().Select(SPSchemaConstants.Row, SPOnlineClaimsContext.DefaultNamespaces);

                // Rows are processed in document order. A failing row is skipped, so CachedFields
                // keeps the rows that parsed.
                while (fieldNavigator.MoveNext())
                {
                    try
                    {
                        var item = new SPFieldCache(this, fieldNavigator.Current);
                        CachedFields.Add(item);
                        // The log write is passed as a delegate to LogService.Trace instead of
                        // being called directly.
                        LogService.Trace(() =>
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorInCachingField,
                                item.ToString()));
                    }
                    catch (Exception internalException)
                    {
                        succeeded = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorInCachingField, internalException.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                succeeded = false;
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorInCachingField, ex.Message);
            }
            return succeeded;
        }

        public UserDomainMappings GetMappedUsers()
        {
            // The file path is the projects folder, then the current project name, then the fixed
            // source-target user file name from ProjectSettings.
            var path = Path.Combine(Product.ProjectsFolderPath, Product.ProjectName, ProjectSettings.SOURCE_TARGET_USER_FILE_NAME);
            if (File.Exists(path))
            {
                return UserDomainMappings.Load(path);
            }
            return null;
        }

        /// <summary>
        /// Joins the column names with the product separator and formats them with the message. For
        /// example, names "Dept" and "Owner" become "Dept" + separator + "Owner" inside the
        /// MappingMessageFormat resource text.
        /// </summary>
        protected String BuildMappingMessage(String message, IEnumerable<String> columnNames)
        {
            return String.Format(Resources.Global.MappingMessageFormat, String.Join(ProductConstants.ColumnNameSeparator, columnNames), message);
        }

        /// <summary>
        ///     [MapColumns]
        /// </summary>
        /// <param name="columnMapping"></param>
        public void MapColumns(List<ColumnSettings> columnMapping, ProjectSettings project)
        { 
            // Target display names that find no usable field are collected here and reported
            // together through UnMappedColumns and MappingMessage.
            var unMappedColumnNames = new List<String>();
            // MappedColumns is rebuilt on every call. UnMappedColumns and MappingMessage are only
            // reassigned when something fails to map, so after a fully successful call they keep
            // their earlier values.
            MappedColumns.Clear();

            // For on-premises jobs the supplied column settings are ignored and fields are chosen
            // automatically from CachedFields.
            if (project.MigrationJobType == JobType.SPOnPremises)
                IdentifyMetadataColoumns();
            else
            {
                foreach (var mapping in columnMapping)
                {
                    // A setting takes part only when it names a SharePoint column and supplies
                    // either a source column or a default value; others are passed over silently.
                    if (!String.IsNullOrWhiteSpace(mapping.SharePointColumn))
                    {
                        if (!String.IsNullOrWhiteSpace(mapping.SourceColumn) || !String.IsNullOrWhiteSpace(mapping.DefaultValue))
                        {
                            try
                            {
                                // when the source is sharepoint default - 
                                // need not to map, since it doesnt have any source mapping
                                if (String.Equals(mapping.Source, "sharepoint", StringComparison.InvariantCultureIgnoreCase))
                                    continue;


                                // Both names are trimmed, so " Title " in the settings matches the
                                // same way as "Title".
                                var sourceColumnName = mapping.SourceColumn.Trim();
                                var targetColumnName = mapping.SharePointColumn.Trim();

                                var internalColumnName = String.Empty;
                                SPFieldCache targetColumn = null;
                                // Three resource display names are routed to fixed internal fields
                                // (Title, Editor, Author) instead of a display-name search. Any
                                // other name is matched case-insensitively against each field's
                                // DisplayName, and the first hit wins.
                                if (String.Equals(targetColumnName, Resources.Global.SharePointColumnTitle, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    targetColumn = CachedFields.FirstOrDefault(c => String.Equals(c.InternalName, SPBuiltInFieldId.Title, StringComparison.InvariantCultureIgnoreCase));
                                }
                                else if (String.Equals(targetColumnName, Resources.Global.SharePointModifiedByColumn, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    targetColumn = CachedFields.FirstOrDefault(c => String.Equals(c.InternalName, SPBuiltInFieldId.Editor, StringComparison.InvariantCultureIgnoreCase));
                                }
                                else if (String.Equals(targetColumnName, Resources.Global.SharePointCreatedByColumn, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    targetColumn = CachedFields.FirstOrDefault(c => String.Equals(c.InternalName, SPBuiltInFieldId.Author, StringComparison.InvariantCultureIgnoreCase));
                                }
                                else
                                {
                                    targetColumn = CachedFields.FirstOrDefault(
                                        item => String.Equals(item.DisplayName, targetColumnName, StringComparison.InvariantCultureIgnoreCase));
                                }

                                // A name with no cached field is recorded as unmapped and the
                                // setting is skipped.
                                if (targetColumn == null)
                                {
                                    unMappedColumnNames.Add(targetColumnName);
                                    continue;
                                }

                                

                                // when the target column is Hyperlink and source is filename
                                // need to use url field to set the hyperlink
                                if (String.Equals(targetColumn.InternalName, SPBuiltInFieldId.FileLeafRef, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // The FileLeafRef target is swapped for the FileRef field
                                    // before any further checks, so the URL field is the one
                                    // placed in MappedColumns.
                                    targetColumn = CachedFields.FirstOrDefault(c => String.Equals(c.InternalName, SPBuiltInFieldId.FileRef, StringComparison.InvariantCultureIgnoreCase));
                                }

                                // when there is metadata service, try to get secondary column (choice)
                                if (ValidateReadonlyOrSecondaryColumns(targetColumn))
                                {
                                    // A target listed as a secondary field of some Text field is
                                    // reported as unmapped rather than mapped directly.
                                    unMappedColumnNames.Add(targetColumnName);
                                    continue;
                                }
                                
                                // internalColumnName is never changed from empty on this path, so
                                // user-driven sources carry an empty InternalName, unlike those
                                // built by MapColumn.
                                var metadataSource = new MetadataSource
                                {
                                    SourceName = sourceColumnName,
                                    InternalName = internalColumnName,
                                    DefaultValue = mapping.DefaultValue
                                };

                                // The Source value chooses the type case-insensitively. For
                                // example, "CSV" gives MetadataFile and "fileproperties" gives
                                // FileProperties, while any unrecognised value falls through to
                                // DefaultValue.
                                if (String.Equals(mapping.Source, "csv", StringComparison.InvariantCultureIgnoreCase))
                                    metadataSource.SourceType = MetadataSourceType.MetadataFile;
                                else if (String.Equals(mapping.Source, "fileproperties", StringComparison.InvariantCultureIgnoreCase))
                                    metadataSource.SourceType = MetadataSourceType.FileProperties;
                                else if (String.Equals(mapping.Source, "RuntimeProperties", StringComparison.InvariantCultureIgnoreCase))
                                    metadataSource.SourceType = MetadataSourceType.RunTimeProperties;
                                else
                                    metadataSource.SourceType = MetadataSourceType.DefaultValue;
                                
                                // When two settings resolve to the same field, the first one is
                                // kept and later ones are dropped without being reported.
                                if (!MappedColumns.ContainsKey(targetColumn))
                                {
                                    MappedColumns.Add(targetColumn, metadataSource);
                                }
                            }
                            catch (Exception exception)
                            {
                                // An exception in one setting is logged and the loop moves on to
                                // the next setting, so one bad row does not stop the mapping.
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorWhenTryingToFetchMetadata, exception.Message);
                            }
                        }
                    }
                }
            }
            // Only failures trigger the message. The list becomes UnMappedColumns itself, so the
            // names are kept in settings order and may repeat.
            if (unMappedColumnNames.Count > 0)
            {
                UnMappedColumns = unMappedColumnNames;
                MappingMessage = BuildMappingMessage(Resources.Global.ColumnsCouldntBeMapped, unMappedColumnNames);
            }
        }
        /// <summary>
        /// Runs in two passes. The first gathers the RelatedFieldId of each taxonomy field, and the
        /// second maps the fields that pass IsMappableField, leaving out those related ids.
        /// </summary>
        private void IdentifyMetadataColoumns()
        {
            var relatedFieldIds = new List<String>();
            try
            {
                // If reading a field throws during the first pass, the ids gathered so far are
                // kept and the second pass still runs with them.
                foreach (var field in CachedFields)
                {
                    if (field.FieldType.Equals(SPFieldTypes.TaxonomyFieldType) || field.FieldType.Equals(SPFieldTypes.TaxonomyFieldTypeMulti))
                    {
                        if (!String.IsNullOrWhiteSpace(field.RelatedFieldId))
                            relatedFieldIds.Add(field.RelatedFieldId);
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(ID, ProductConstants.LogCategory, Resources.Global.FieldMappingDetails, Resources.Global.UnableToIdentifyRelatedFields, exception.Message);
            }

            // Each field is handled inside its own try, so a field that throws is logged and the
            // remaining fields are still considered.
            foreach (var field in CachedFields)
            {
                try
                {
                    var isFieldMapped = false;
                    // The ID comparison ignores case. A matched field is logged as skipped and,
                    // with isFieldMapped still false, is reported as not mapped.
                    if (relatedFieldIds.Contains(field.ID, StringComparer.InvariantCultureIgnoreCase))
                    {
                        LogService.ActiveLogWriter.WriteLine(ID, ProductConstants.LogCategory, Resources.Global.FieldMappingDetails,
                            Resources.Global.RelatedFieldSkipped,
                            field.InternalName,
                            field.DisplayName,
                            field.ReadOnlyField ? Resources.Global.ReadOnly : Resources.Global.Editable,
                            field.Hidden ? Resources.Global.Hidden : Resources.Global.Visible,
                            field.FromBaseType ? Resources.Global.BaseType : Resources.Global.Custom,
                            isFieldMapped ? Resources.Global.Mapped : Resources.Global.NotMapped);
                    }
                    else if (IsMappableField(field))
                    {
                        // MapColumn returns false if the field is already a key, so a field
                        // already in MappedColumns is traced as not mapped.
                        isFieldMapped = MapColumn(field);
                    }

                    // The per-field trace is passed as a delegate and runs for skipped, mapped and
                    // unmappable fields alike.
                    LogService.Trace(() =>
                        LogService.ActiveLogWriter.WriteLine(ID, ProductConstants.LogCategory, Resources.Global.FieldMappingDetails,
                            field.InternalName,
                            field.DisplayName,
                            field.ReadOnlyField ? Resources.Global.ReadOnly : Resources.Global.Editable,
                            field.Hidden ? Resources.Global.Hidden : Resources.Global.Visible,
                            field.FromBaseType ? Resources.Global.BaseType : Resources.Global.Custom,
                            isFieldMapped ? Resources.Global.Mapped : Resources.Global.NotMapped));
                }
                catch (Exception exception)
                {
                    // The error entry names the field's internal and display names so the failing
                    // field can be found in the log.
                    LogService.ActiveLogWriter.WriteError(ID, ProductConstants.LogCategory, Resources.Global.FieldMappingDetails, field.InternalName, field.DisplayName, exception.Message);
                }
            }
        }
        /// <summary>
        /// Adds an automatic mapping whose source is the field's own display name in the metadata
        /// file, carrying over the field's default value.
        /// </summary>
        private bool MapColumn(SPFieldCache c)
        {
            if (MappedColumns.ContainsKey(c))
                return false;

            var source = new MetadataSource
            {
                SourceName = c.DisplayName,
                InternalName = c.InternalName,
                DefaultValue = c.DefaultValue,
                SourceType = MetadataSourceType.MetadataFile
            };

            MappedColumns.Add(c, source);
                

            return true;
        }

        /// <summary>
        ///     Decides whether a column of the source list takes part in the metadata migration
        /// </summary>
        private bool IsMappableField(SPFieldCache field)
        {
            // Rules are tried in order and the first decisive one wins. When the project does not
            // keep document ids, the three document-id fields are refused before any other rule is
            // tried.
            if (!Product.Project.ListElement.SameDocumentID)
            {
                if (field.InternalName == SPBuiltInFieldId.DocumentId ||
                    field.InternalName == SPBuiltInFieldId.DocumentIdUrl ||
                    field.InternalName == SPBuiltInFieldId.DocumentIdPersistId)
                    return false;
            }

            // In a document library, a LibraryFieldNames match accepts the field immediately.
            // Outside libraries, Attachments is always refused.
            if (field.ParentList.BaseTemplate == SPListTemplateIds.DocumentLibrary)
            {
                if (LibraryFieldNames.Contains(field.InternalName))
                    return true;
            }
            else if (field.InternalName == SPBuiltInFieldId.Attachments)
            {
                return false;
            }

            // Picture libraries refuse ThumbnailExists but skip the hidden-group test. In other
            // lists, hidden-group fields are refused except FileLeafRef.
            if (field.ParentList.BaseTemplate == SPListTemplateIds.PictureLibrary)
            {
                if (field.InternalName == SPBuiltInFieldId.ThumbnailExists)
                    return false;
            }
            else if (field.Group == SPFieldGroups.HiddenGroup && field.InternalName != SPBuiltInFieldId.FileLeafRef)
            {
                return false;
            }

            // User-defined fields pass. So does any field that is both visible and writable.
            if (field.IsUserDefined)
                return true;

            if (!field.Hidden && !field.ReadOnlyField)
                return true;

            // Hidden or read-only built-in fields pass only by name, through SystemFieldNames, or
            // through the survey and event rules below.
            if (SystemFieldNames.Any(name => String.Equals(name, field.InternalName, StringComparison.InvariantCultureIgnoreCase)))
                return true;

            // On surveys, custom (non-base-type) visible read-only fields are accepted. For
            // example, a visible read-only custom field in a survey returns true here.
            if (field.ParentList.BaseTemplate == SPListTemplateIds.Survey && !field.FromBaseType && !field.Hidden && field.ReadOnlyField)
                return true;

            if (field.ParentList.BaseTemplate == SPListTemplateIds.Events)
            {
                if (EventFieldNames.Contains(field.InternalName, StringComparer.InvariantCultureIgnoreCase))
                    return true;
            }

            return false;
        }

        /// <summary>
        ///     [ValidateReadonlyOrSecondaryColumns]
        ///     This method is used to detect if a column has metadata service or readonly
        /// </summary>
        /// <param name="c"></param>
        /// <returns></returns>
        private Boolean ValidateReadonlyOrSecondaryColumns(SPFieldCache c)
        {
            // Only fields whose FieldType equals the Text resource string are searched. True means
            // one of them lists c among its SecondaryFields.
            return CachedFields
                   .Where(item => String.Equals(item.FieldType, Resources.Global.Text, StringComparison.InvariantCultureIgnoreCase))
                   .Any(item => item.SecondaryFields.Contains(c));
        }

        /// <summary>
        /// Each property below runs a fresh XPath query on the mounted row on every access; nothing
        /// is cached. Reading one before MountAsync succeeds dereferences a null row.
        /// </summary>
        public bool EnableVersioning { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.VersioningEnabled, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.EnableVersioning)).ValueAsBoolean; } }
        public bool EnableMinorVersions { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.EnableMinorVersions, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.EnableMinorVersions)).ValueAsBoolean; } }
        public bool EnableModeration { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.EnableModeration, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.EnableModeration)).ValueAsBoolean; } }
        public string ParentWebUrl { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.ParentWebUrl, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.ParentWebUrl)).Value; } }
        public string Title { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.Title, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.Title)).Value; } }
        /// <summary>
        /// Unlike the others, this value comes from the schema row fetched with
        /// NewFieldSchemaQuery.
        /// </summary>
        public string ServerRelativeUrl { get { return _selectedListInformation.SelectSingleNode(SPSchemaConstants.RootFolder, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.ServerRelativeUrl)).Value; } }
        public String BaseTemplate { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.BaseTemplate, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.BaseTemplate)).Value; } }
        public String BaseType { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.BaseType, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.BaseType)).Value; } }
        public String EntityTypeName { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.EntityTypeName, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(this.EntityTypeName)).Value; } }
        /// <summary>
        /// XmlConvert.DecodeName turns _xHHHH_ escapes back into characters, so
        /// "Shared_x0020_Documents" reads as "Shared Documents".
        /// </summary>
        public String EntityTypeNameDecoded { get { return XmlConvert.DecodeName(EntityTypeName);} }

        /// <summary>
        /// Uses GetNodeValueOrEmpty directly and skips the EnsureAvailability call the neighbouring
        /// properties make.
        /// </summary>
        public String ItemCount { get { return _cachedListInformation.SelectSingleNode(SPSchemaConstants.ItemCount, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty(); } }
        
        #region Public

        /// <summary>
        /// Gets Whether the current list has unique permissions or inheriting from parent
        /// </summary>
        public Task<Boolean> HasUniquePermission { get { return _uniquePermissionCheck.Value; } }
        /// <summary>
        ///     Gets or Sets List Columns as returned by the User Service
        /// </summary>
        public List<SPFieldCache> CachedFields { get; private set; }
        /// <summary>
        /// Gets or Sets List ContentTypes
        /// </summary>
        public List<SPContentTypeCache> CachedContentTypes { get; private set; }

        /// <summary>
        /// Reading the property starts the template request on first access. Later reads return the
        /// same task.
        /// </summary>
        public Task<List<SPListTemplateCache>> ListTemplates { get { return _listTemplate.Value; } }

        public XPathDocument FieldsDocument { get; private set; }

        public String MappingMessage { get; private set; }
        /// <summary>
        /// Keyed by the cached field instance, so lookups must use objects taken from CachedFields.
        /// </summary>
        public Dictionary<SPFieldCache, MetadataSource> MappedColumns { get; private set; }

        public Guid ID { get { return _id; } }

        public SPWebCache ParentWeb { get { return _parentWeb; } }

        /// <summary>
        /// Stays null until a MapColumns call leaves at least one column unmapped.
        /// </summary>
        public List<String> UnMappedColumns { get; private set; }

        public SPOnlineClaimsContext Context { get { return _spOnlineClaimsContext; } }

        /// <summary>
        /// Null when the project has no user mapping file.
        /// </summary>
        public UserDomainMappings MappedUsers { get { return _mappedUsers.Value; } }
        #endregion

        #endregion

        #region Public Method(s)

        /// <summary>
        /// Replaces a view's query through the client object model and returns the view's updated
        /// HTML schema. Returns null after logging if any step fails.
        /// </summary>
        public XPathDocument UpdateListView(Guid viewId, String query)
        {
            try
            {
                using (var clientContext = _spOnlineClaimsContext.CreateClientContext(this.ParentWebUrl))
                {
                    var targetView = clientContext.Web.Lists.GetById(this.ID).Views.GetById(viewId);
                    clientContext.Load(targetView);
                    // The first round trip loads the view so the changes below apply to the loaded
                    // object.
                    clientContext.ExecuteQuery();
                    targetView.ViewQuery = query;
                    targetView.Update();
                    // The second round trip commits ViewQuery. HtmlSchemaXml is then read from the
                    // updated view and parsed into a new XPathDocument.
                    clientContext.ExecuteQuery();
                    return new XPathDocument(new StringReader(targetView.HtmlSchemaXml));
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.UnableToUpdateExistingView, this.ServerRelativeUrl, viewId.ToString(), query, exception.Message);
            }
            // Reached only through the catch; callers must handle a null document.
            return null;
        }

        /// <summary>
        /// Pushes unresolved choice values back to the server for each cached field flagged with
        /// them, one field at a time, using a single form digest fetched up front.
        /// </summary>
        public async Task UpdateChoiceFieldsAsync()
        {
            try
            {
                var contextInformation = await _spOnlineClaimsContext.GetContextInformationAsync().ConfigureAwait(false);
                // Without a digest no update can be posted, so the whole run is logged and
                // abandoned before any field is touched.
                if (null == contextInformation || string.IsNullOrWhiteSpace(contextInformation.FormDigestValue))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorWhenUpdatingChoiceFields, Resources.Global.UnableToCacheFormDigest);
                    return;
                }

                // The filter is evaluated lazily as the loop runs.
                var fields = CachedFields.Where(c => c.DoesContainUnresolvedChoiceLiterals);
                foreach (var item in fields)
                {
                    // Updates are awaited one after another. UpdateChoiceFieldAsync logs its own
                    // failures, so one bad field does not stop the rest.
                    await this.UpdateChoiceFieldAsync(item, contextInformation.FormDigestValue).ConfigureAwait(false);
                }
            }
            catch (AggregateException exception)
            {
                // As in MountAsync, HTTP errors are logged and every inner exception is treated as
                // handled, so nothing propagates to the caller.
                exception.Handle(innerException =>
                {
                    if (innerException is HttpRequestException)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorWhenUpdatingChoiceFields, innerException.Message);
                    return true;
                });

            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory, Resources.Global.ErrorWhenUpdatingChoiceFields, exception.Message);
            }
        }

        /// <summary>
        /// Sends a REST MERGE that replaces a field's choice list with its known choices followed
        /// by its unresolved ones.
        /// </summary>
        private async System.Threading.Tasks.Task UpdateChoiceFieldAsync(SPFieldCache field, String formDigest)
        {
            try
            {
                var choiceList = new List<String>();
                // Existing choices come first and duplicates are not removed. For example, Choices
                // ["A","B"] plus unresolved ["C"] posts ["A","B","C"].
                choiceList.AddRange(field.Choices);
                choiceList.AddRange(field.UnresolvedChoices);

                // A FieldTypeKind of 6 is sent as SP.FieldChoice and any other kind as
                // SP.FieldMultiChoice, with the choices wrapped as an Edm.String collection.
                var content = new StringContent(JsonConvert.SerializeObject(new
                {
                    __metadata = new {type = field.FieldTypeKind == 6 ? "SP.FieldChoice" : "SP.FieldMultiChoice"},
                    FieldTypeKind = field.FieldTypeKind, 
                    Choices = new 
                    {
                        __metadata = new {type = "Collection(Edm.String)"},
                        results = choiceList
                    }
                }), Encoding.UTF8, "application/json");

                // The digest travels as a content header. The content type is then reset so it
                // reads exactly application/json with charset utf-8.
                content.Headers.Add("X-RequestDigest", formDigest);
                content.Headers.ContentType = new MediaTypeHeaderValue("application/json");
                content.Headers.ContentType.Parameters.Add(new NameValueHeaderValue("charset", "utf-8"));

                // Builds a web-relative REST path. For example, "/sites/hr/" yields
                // "/sites/hr/_api/web/lists(guid'<list id>')/fields('<field id>')".
                var updatedUrl = String.Format("{0}/_api/web/lists(guid'{1}')/fields('{2}')", _parentWeb.ServerRelativeUrl.TrimEnd('/'), this._id, field.ID);

                // MERGE with IF-MATCH * on the POST applies the update regardless of the field's
                // current version.
                var request = new HttpRequestMessage(HttpMethod.Post, updatedUrl) { Content = content };
                request.Headers.Add("X-HTTP-Method", "MERGE");
                request.Headers.Add("IF-MATCH", "*");
                // A non-success status is logged with the reason phrase and the posted choices,
                // and nothing is thrown for it.
                using (var response = await _spOnlineClaimsContext.SendAsync(request))
                {
                    if (response.IsSuccessStatusCode)
                        LogService.Trace(
                            () =>
                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ProductConstants.LogCategory,
                                    Resources.Global.ErrorWhenUpdatingChoiceField, field.DisplayName, Resources.Global.SuccessfullyUpdatedChoiceField));
                    else
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory,
                            Resources.Global.ErrorWhenUpdatingChoiceField, field.DisplayName, response.ReasonPhrase,
                            Resources.Global.ChosenChoices, string.Join(", ", choiceList));
                }
            }
            catch (Exception exception)
            {
                // Exceptions are logged with the field's display name and swallowed, so the
                // caller's loop continues.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ProductConstants.LogCategory,
                    Resources.Global.ErrorWhenUpdatingChoiceField, field.DisplayName, exception.Message);
            }
        }
        
        
        #endregion

    }
}
