/*
 * Replicates site columns and lookup mappings from a source site to a SharePoint Online target;
 * this part of the partial replicator deals mostly with managed-metadata (taxonomy) columns. Term
 * sets on the target are read into flat rows, and a closed term set can be opened for term
 * creation before a field that uses it is created. Fields mapped to a Dynamics entity go through a
 * create loop that may run twice, with target retries lowered to 1 for the second try. The methods
 * share state on `_storageClient.TargetContext`, which cross-site replication swaps out for a
 * while and then puts back, and they read the `_siteFields` and `_targetTermSets` caches. Lookup
 * mapping finds the target lookup field, repoints matching fields of the looked-up list, and then
 * records the association.
 */
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Xml.XPath;
using Pelvera.DocKIT.Utilities;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using System.Net.Http;
using Newtonsoft.Json;
using System.Web;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Core.Azure;
using SPTargetContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        #region Site Field replication

        /// <summary>
        /// Builds the cached view of a target list and stores it in `ListCache` under
        /// `targetListId`. Lookup and lookup-multi fields add their lookup details to one shared
        /// `CachedLookupColumns` collector. Web fields whose extended type is any of the three
        /// taxonomy kinds are then checked against the cached list and that collector.
        /// </summary>
        private async Task<SPListCache> CacheTargetList(Guid targetListId)
        {
            
            SPListCache cachedList = _storageClient.TargetContext.CacheList(targetListId);
            CachedLookupColumns cachedLookupColumns = new CachedLookupColumns();

            // The web's available fields are fetched once, before the loops, so a single request
            // serves every taxonomy check below.
            List<XmlSchemaFieldCreationInformation> availableFields = await GetAvailableWebFields();

            foreach (var cachedField in cachedList.AllFields)
            {
                // Only lookup and lookup-multi fields carry lookup information. Each is awaited in
                // turn, so the collector is filled one field at a time rather than concurrently.
                if (cachedField.FieldTypeKind == FieldType.Lookup ||
                    cachedField.FieldTypeKind == FieldType.LookupMulti)
                {
                    await CacheLookupInformation(cachedField, cachedLookupColumns);
                }
            }

            foreach (var availableField in availableFields)
            {
                if (availableField.SchemaXmlExtended.FieldTypeKind == AgileType.Taxonomy ||
                    availableField.SchemaXmlExtended.FieldTypeKind == AgileType.TaxonomyMulti ||
                    availableField.SchemaXmlExtended.FieldTypeKind == AgileType.TaxonomyMultiHierarchy)
                {
                    // Runs for taxonomy-typed web fields only; the other kinds of available field
                    // are not examined here.
                    DetectTargetListTaxonomyDependentFields
                    (
                        availableField,
                        cachedList,
                        cachedLookupColumns
                    );
                }
            }

            // Assigned through the indexer, so a second call for the same list id replaces the
            // earlier entry instead of throwing on a duplicate key.
            _storageClient.TargetContext.ListCache[targetListId] = cachedList;

            return cachedList;
        }

        /// <summary>
        /// Walks the target's term stores, then their groups, then their term sets. Each level
        /// needs its own ExecuteQuery round trip. Every term set becomes one `TaxonomyDetails` row
        /// that repeats its store's and group's names and ids. A failure inside one group is logged
        /// and the loop goes on with the next group, and a failure reading a store's groups skips
        /// on to the next store. The result can therefore be partial, and it is empty when no store
        /// could be read.
        /// </summary>
        private List<TaxonomyDetails> PersistTermSetInformation(ClientContext clientContext)
        {
            // The term-set list is computed once and reused; this method never assigns _targetTermSets, so the
            // cache must be filled by the caller.
            if (_targetTermSets != null)
                return _targetTermSets;
            List<TaxonomyDetails> termSetList = new List<TaxonomyDetails>();

            try
            {
                #region   Term store details
                TaxonomySession taxonomySession = TaxonomySession.GetTaxonomySession(clientContext);
                try
                {
                    // CSOM collections must be loaded and the query executed before they are
                    // enumerated; the same load-then-execute step repeats for groups and term sets
                    // below.
                    clientContext.Load(taxonomySession.TermStores);
                    clientContext.ExecuteQuery();
                    foreach (TermStore termStore in taxonomySession.TermStores)
                    {
                        try
                        {
                            // Captured once per store so every row produced for this store carries
                            // the same store name and id.
                            string termStoreName = termStore.Name;
                            string termStoreId = termStore.Id.ToString();
                            clientContext.Load(termStore.Groups);
                            clientContext.ExecuteQuery();
                            #region Term Store Group details
                            foreach (TermGroup termGroup in termStore.Groups)
                            {
                                try
                                {
                                    string termGroupName = termGroup.Name;
                                    string termGroupId = termGroup.Id.ToString();
                                    clientContext.Load(termGroup.TermSets);
                                    clientContext.ExecuteQuery();
                                    // One row per term set. `IsOpenForCreation` keeps the set's
                                    // open-for-term-creation flag, which ReplicateSiteField uses
                                    // to decide whether a set must be opened before a field is
                                    // created.
                                    foreach (Microsoft.SharePoint.Client.Taxonomy.TermSet termSet in termGroup.TermSets)
                                    {
                                        termSetList.Add
                                        (
                                            new TaxonomyDetails()
                                            {
                                                TermSetName = termSet.Name,
                                                TermSetGUID = termSet.Id.ToString(),
                                                TaxonomyGroupName = termGroupName,
                                                TaxonomyGroupGUID = termGroupId,
                                                TermStoreName = termStoreName,
                                                TermStoreGUID = termStoreId,
                                                IsOpenForCreation = termSet.IsOpenForTermCreation
                                            }
                                        );
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failing group is logged and skipped; term sets already
                                    // collected from earlier groups stay in the list.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.TaxonomyOperationFailed, new string[] { Resources.TermSetProcessDetails, ex.Message });
                                }
                            }
                            #endregion
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.TaxonomyOperationFailed, new string[] { Resources.TermGroupDetails, ex.Message });
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.TaxonomyOperationFailed, new string[] { Resources.TermStoreDetails, ex.Message });
                }
                #endregion
            }
            catch (Exception ex)
            {
                // The outermost catch also covers a failure while getting the taxonomy session
                // itself.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.TaxonomyOperationFailed, new string[] { Resources.TheGivenTermSetGUID, ex.Message });
            }
            return termSetList;
        }

        /// <summary>
        /// Opens a term set for term creation when asked to. It loads only the set's
        /// `IsOpenForTermCreation` flag and writes only when `isOpen` is true and the set is still
        /// closed, so a false `isOpen` or an already open set leads to no write. Malformed GUID
        /// strings throw inside the try and are logged. Every path, failures included, returns
        /// true.
        /// </summary>
        public bool TermSetOpen(ClientContext clientContext, bool isOpen, string termStoreId, string termSetId)
        {
            try
            {
                TaxonomySession taxonomySession = TaxonomySession.GetTaxonomySession(clientContext);
                TermStore termStore = taxonomySession.TermStores.GetById(new Guid(termStoreId));
                Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = termStore.GetTermSet(new Guid(termSetId));

                // Session, store and the single term-set property are queued together and fetched
                // in one ExecuteQuery.
                clientContext.Load(taxonomySession);
                clientContext.Load(termStore);
                clientContext.Load(termSet, t => t.IsOpenForTermCreation);
                clientContext.ExecuteQuery();
                if (isOpen && !termSet.IsOpenForTermCreation)
                {
                    termSet.IsOpenForTermCreation = true;
                    // Setting the property only changes the client object. CommitAll on the store
                    // followed by ExecuteQuery sends the change to the server.
                    termStore.CommitAll();
                    clientContext.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.TaxonomyOperationFailed, new string[] { ex.Message });
            }
            return true;
        }
        #endregion

        /// <summary>
        /// Replicates the site column
        /// </summary>
        /// <param name="sourceField">Field in the on-premises web.</param>
        /// <param name="targetPath">Path to the remote web.</param>
        /// <returns>True, if field replicated successfully; False, if field not replicated.</returns>
        private async Task<bool> ReplicateSiteField(ISPFieldInfo sourceField, string targetPath)
        {
            // Starts as false, so a field that fails the schema check is reported as not
            // replicated.
            bool? remoteFieldCreated = false;
            #region Dynamics 365
            // The Dynamics path is taken only for a non-null field whose `MappedEntityFieldId` is
            // not empty; any other field skips to the single schema attempt after this region.
            bool isDynamicsSite = sourceField.IsNotNull() && sourceField.MappedEntityFieldId != Guid.Empty;
            if (isDynamicsSite)
            {
                SiteFieldNode targetField;
                var orginalRetry = default(int);
                var isRetryAttempted = default(bool);
                bool retryDynamicFieldCreate;
                // Runs at most twice. On the first pass, if the schema check fails and yields no
                // target field, the field is created directly through `OwnerField.Create` and the
                // loop repeats. The repeated pass never sets the retry flag again, so the loop
                // then ends.
                do
                {
                    retryDynamicFieldCreate = false;
                    if (CanReplicateFieldUsingSchemaXml(null, sourceField, out targetField))
                    {
                        if (isRetryAttempted)
                        {
                            // On the retry pass the field was already created directly, so success
                            // is confirmed, not replicated again. Exactly one owner field whose
                            // `EntityName` equals the `InternalName` counts as created; zero or
                            // several matches leave the result unchanged.
                            var existingField = sourceField.OwnerField.Fields.Where(m => m.EntityName == sourceField.InternalName);
                            if (existingField.Count() == 1)
                            {
                                remoteFieldCreated = true;
                            }
                        }
                        else
                        {
                            remoteFieldCreated = (await ReplicateSiteFieldsUsingSchema(sourceField, targetPath, string.Empty)).Result;
                        }
                    }
                    else if (targetField == null && !isRetryAttempted)
                    {
                        // Keeps the current retry count and forces a single attempt for the direct
                        // creation. The value kept here is written back after the loop.
                        orginalRetry = _storageClient.TargetContext.RetryAttempts;
                        _storageClient.TargetContext.RetryAttempts = 1;
                        IEnumerable<TaxonomyDetails> taxonomyDetails = default;
                        // `&&` binds tighter than `||`, so this reads as: kind Taxonomy, or kind
                        // TaxonomyMulti whose extended schema kind is Taxonomy. A plain
                        // TaxonomyMulti field with another extended kind does not match.
                        if (sourceField.FieldTypeKind == FieldType.Taxonomy.ToString() || sourceField.FieldTypeKind == FieldType.TaxonomyMulti.ToString() && sourceField.SchemaXmlExtended.FieldTypeKind == AgileType.Taxonomy)
                        {
                            // Reads `_targetTermSets`, which PersistTermSetInformation does not
                            // fill itself, and keeps only the open sets. When at least one set is
                            // open and the field's own set is not among them, that set is opened
                            // before the field is created.
                            taxonomyDetails = _targetTermSets.Where(taxDetails => taxDetails.IsOpenForCreation == true).ToList();
                            if (taxonomyDetails.Count() > 0 && !taxonomyDetails.Where(taxDetails => taxDetails.TermSetGUID == sourceField.SchemaXmlExtended.TermSetGUID).Any())
                            {
                                remoteFieldCreated = TermSetOpen
                                    (
                                        _storageClient.TargetContext.Context,
                                        true,
                                        sourceField.SchemaXmlExtended.TermStoreGUID,
                                        sourceField.SchemaXmlExtended.TermSetGUID
                                    );
                            }                        
                        }
                        // Creates the field directly and then releases the target context, before
                        // the term set is revisited and the loop retries.
                        sourceField.OwnerField.Create(new List<ISPFieldInfo>() { sourceField });
                        _storageClient.TargetContext.ReleaseTargetContext(true);
                        if (sourceField.FieldTypeKind == FieldType.Taxonomy.ToString() || sourceField.FieldTypeKind == FieldType.TaxonomyMulti.ToString() && sourceField.SchemaXmlExtended.FieldTypeKind == AgileType.Taxonomy)
                        {
                            // The same test as before creation, on the same `taxonomyDetails`, so
                            // TermSetOpen is called with false only for a set that was passed to
                            // it with true.
                            if (taxonomyDetails.Count() > 0 && !taxonomyDetails.Where(taxDetails => taxDetails.TermSetGUID == sourceField.SchemaXmlExtended.TermSetGUID).Any())
                            {
                                TermSetOpen
                                (
                                    _storageClient.TargetContext.Context,
                                    false, 
                                    sourceField.SchemaXmlExtended.TermStoreGUID, 
                                    sourceField.SchemaXmlExtended.TermSetGUID
                                );
                            }
                        }
                        LogService.ActiveLogWriter.WriteInfo(Guid.Empty, Resources.ReplicationRetry, Resources.DynamicsSiteCloumnCreationErrored, new string[] { sourceField.InternalName, sourceField.DisplayName, Resources.RetryingFieldCreationWithSchmaXml });
                        isRetryAttempted = true;
                        retryDynamicFieldCreate = true;
                    }
                } while (retryDynamicFieldCreate);
                _storageClient.TargetContext.RetryAttempts = orginalRetry;
                return (bool)remoteFieldCreated;
            }
            #endregion
            // Fields without a Dynamics mapping get a single schema-based attempt; when the check
            // fails the method returns false.
            if (CanReplicateFieldUsingSchemaXml(null, sourceField, out SiteFieldNode field))
            {
                remoteFieldCreated = (await ReplicateSiteFieldsUsingSchema(sourceField, targetPath, string.Empty)).Result;
            }

            return (bool)remoteFieldCreated;
        }

        /// <summary>
        /// Decides from `SourceID` whether a field depends on a column outside the list. A GUID
        /// that differs from the list's own id means dependent, and a GUID equal to it means the
        /// field belongs to the list. A non-GUID `SourceID` counts as dependent only when it parses
        /// as an absolute URI and the field has a non-blank `Group`. Anything else, or an
        /// exception, gives false.
        /// </summary>
        private bool IsDependentFieldOfTargetTaxonomy(ISPListInfo list, ISPFieldInfo field)
        {
            try
            {
                Guid termSetId = Guid.Empty;
                if (Guid.TryParse(field.SourceID, out termSetId))
                    return !termSetId.Equals(list.Id);
                else if (!string.IsNullOrWhiteSpace(field.Group) && Uri.TryCreate(field.SourceID, UriKind.Absolute, out Uri targetFieldSourceId))
                    return true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, Resources.ErrorWhileDeterminingIfFieldIsDependentFieldOfTaxonomy, new string[] { field.DisplayName, ex.Message });
            }
            return false;
        }

        /// <summary>
        /// Returns false for fields of kind Taxonomy, leaving `siteField` null. For a dependent
        /// field it returns true and tries to find the matching cached site field: first by the
        /// `Resources.CachedId` attribute equal to `SourceID`, then by `Name` equal to
        /// `InternalName`, both ignoring case. It returns true even when neither lookup finds a
        /// node, in which case `siteField` stays null.
        /// </summary>
        private bool DetectTargetListTaxonomyDependentFields(ISPListInfo list, ISPFieldInfo field, out SiteFieldNode siteField)
        {
            bool isDependentFieldOfTargetTaxonomy = false;
            siteField = null;
            if (field.FieldTypeKind == FieldType.Taxonomy.ToString())
                return false;

            if (IsDependentFieldOfTargetTaxonomy(list, field))
            {
                isDependentFieldOfTargetTaxonomy = true;
                siteField = _siteFields.FirstOrDefault(fieldInfo =>
                {
                    var targetFieldSourceId = fieldInfo.Attributes[Resources.CachedId];
                    return targetFieldSourceId != null && targetFieldSourceId.Value.Equals(field.SourceID, StringComparison.OrdinalIgnoreCase);
                });

                if (siteField == null)
                {
                    siteField = _siteFields.FirstOrDefault(fieldInfo => fieldInfo.Name.Equals(field.InternalName, StringComparison.OrdinalIgnoreCase));
                }
            }

            return isDependentFieldOfTargetTaxonomy;
        }

        /// <summary>
        /// Moves a taxonomy site field into the DocKIT site-column group and then makes sure its
        /// external term stores and term sets are present on the target web. Every exit of the
        /// shown code returns true.
        /// </summary>
        private async Task<bool> ManageSiteFieldLink(string targetPath, SiteFieldNode siteField)
        {
            bool hasSiteCreated = true;

            // Awaited before anything else, because its answer decides whether the group is
            // reassigned at all.
            bool isTermSetAssignedToList = await IsTermSetAssignedToList(_storageClient.TargetContext);

            // Ensure that term set is not assigned to a target list or library before updating
            // or associating the same to a site column. If not, site column assignation would
            // fail with error message "target term is anchored" where the behavior is expected.
            if (!isTermSetAssignedToList)
            {
                // Sometimes, above check will return result prior to site field being actually
                // assigned to the list. Site field will be assignedto the list sometime later.
                // For this kind of failure cases, we shall make a retry until assignment is
                // successful.
                try
                {
                    hasSiteCreated = true;
                    siteField.Group = Resources.GroupDockitSiteColumns;
                }
                catch (Exception ex)
                {
                    // Normalises the node's id attribute for the Guid constructor, for example
                    // "{ab12-cd34}" becomes "AB12-CD34".
                    string resolvedFieldId = siteField.Attributes["id"].Value.ToUpperInvariant().TrimStart('{').TrimEnd('}');

                    // Builds a closed generic type from the type name held in resources, using the
                    // first generic argument of the type that declared the method which threw.
                    Type _spossPublicInterface = Type.GetType(Resources.MicrosoftSharePointClientTaxonomyTaxonomyField).MakeGenericType(ex
                        .TargetSite
                        .ReflectedType
                        .GetGenericArguments()[0]);

                    MethodInfo spClientContextLoadMethod = ex
                        .TargetSite
                        .ReflectedType
                        .GetMethod(Resources.LoadMethod);

                    MethodInfo spTabxonomyFieldUpdateMethod = _spossPublicInterface
                        .GetMethod(Resources.PUpdateMethod);

                    // Locking on the `SiteFieldNode` type object serialises this reload-and-update
                    // across every replicator instance in the process.
                    lock (typeof(SiteFieldNode))
                    {
                        // We need to load and update the field again
                        Microsoft.SharePoint.Client.Field modifiedField = _storageClient.TargetContext.Context.Web.Fields.GetById(new Guid(resolvedFieldId));
                        // Casts the fetched field through the static method named in resources,
                        // queues a load of it with an empty expression list, and queues its
                        // update; the query below sends these.
                        object targetTaxField = _spossPublicInterface.GetMethod(Resources.TaxonomyFieldCastMethod).Invoke(null, new object[] { modifiedField });
                        spClientContextLoadMethod.MakeGenericMethod(_spossPublicInterface).Invoke(_storageClient.TargetContext.Context, new object[] { targetTaxField, TypeConversion.EmptyExpressionArray });
                        spTabxonomyFieldUpdateMethod.Invoke(targetTaxField, new object[0]);

                        // The success callback returns true and the failure callback false; this
                        // call sends the queued load and update.
                        _storageClient.TargetContext.ClientRuntimeContextLoadAndExecuteFailQuery(fc =>
                        {
                            return true;
                        },
                        () => false);
                        siteField.Group = Resources.GroupDockitSiteColumns;
                    }
                }
            }

            if (hasSiteCreated)
            {
                // Ensure all external nodes are made available
                TaxonomyFieldManager spFieldManager = new TaxonomyFieldManager(_storageClient.TargetContext.Context, targetPath);

                // Loads the remote field by static name and queues the external term stores, which
                // the first ExecuteQuery fetches. A second round trip runs only when
                // `TryEnsureExternalTermSets` returns true.
                spFieldManager.TryLoadRemoteFieldInformation(siteField.StaticName);

                spFieldManager.EnsureExternalTermStores();

                spFieldManager.RemoteFieldClientContext.ExecuteQuery();

                if (spFieldManager.TryEnsureExternalTermSets())
                {
                    spFieldManager.RemoteFieldClientContext.ExecuteQuery();
                }
            }

            return hasSiteCreated;
        }

        /// <summary>
        /// Links a list field to its site column on the target. Fields that do not depend on a
        /// column outside the list return true at once. In synchronization mode a field with no
        /// known site column may first be replicated into another site collection under a swapped
        /// target context. Then either the column is replicated and linked, or an already mapped
        /// site column is just linked.
        /// </summary>
        private async Task<bool> ReplicateSiteField(ISPListInfo list, ISPFieldInfo field, string targetPath)
        {
            bool isRemoteFieldReplicated = true;
            SiteFieldNode siteField;

            if (!DetectTargetListTaxonomyDependentFields(list, field, out siteField))
            {
                return isRemoteFieldReplicated;
            }

            // Process the dependent field only (list/document library local/site column synchronization)
            if (_storageClient.TargetContext.RetryAttempts == 0 && siteField == null)
            {
                // While persisting the list, if a list was migrated then we should not migrate
                // but map to the recently migrated site column.
                siteField = _siteFields.FirstOrDefault(fieldInfo =>
                {
                    var spSourceIdAttribute = fieldInfo.Attributes[Resources.CachedId];

                    return spSourceIdAttribute != null && spSourceIdAttribute.Value.Equals(field.SourceID, StringComparison.OrdinalIgnoreCase);
                });
            }

            bool isTaxonomyReplicationDone = false;

            // Replicate taxonomy only once throughout the migration process. Other fields shall refer to
            // the site field (similar to User search scope) for mapping. This migration shall happen only
            // when
            // Site is being migrated; Site happens to be migrated only for the 2nd time
            if (siteField == null && _storageClient.TargetContext.CurrentMode == SPtoSPOMigrationMode.Synchronization)
            {
                var localSiteField = _storageClient.SourceContext.SPOSession.RetrieveSourceFieldInfo(Resources.DefaultWeb, field.StaticName);
                if (localSiteField != null)
                {
                    if (localSiteField.HasAttribute(Resources.CachedId))
                    {
                        // When the source field carries the `Resources.CachedId` attribute, the
                        // target path becomes the site collection created from that value.
                        targetPath = await CreateSiteCollectionAsync(localSiteField.Attributes[Resources.CachedId].Value);
                    }
                    var localSPSource = new SPTargetContext();
                    // A failed connection marks the field as not replicated and skips the
                    // cross-site work.
                    if (!await CreateTargetWebConnection(targetPath, ref localSPSource, false))
                    {
                        isRemoteFieldReplicated = false;
                    }
                    else
                    {
                        if (!localSPSource.SPOSession.RetrieveTargetFieldInfo(Resources.DefaultWeb, field.StaticName).IsNotNull())
                        {
                            // The shared target context is swapped for the new connection so that
                            // ReplicateSiteField works against it, and is put back afterwards so
                            // later steps use the original target.
                            SPTargetContext sPTargetContext = _storageClient.TargetContext;
                            _storageClient.TargetContext = localSPSource;
                            // The assignment inside the condition keeps the replication result
                            // even when it is false, and this overload blocks on `.Result`.
                            if (isRemoteFieldReplicated = ReplicateSiteField(new SPFieldInfo(_storageClient.SourceContext, localSiteField), Resources.DefaultWeb).Result)
                            {
                                isTaxonomyReplicationDone = true;

                                isRemoteFieldReplicated = await CreateWebLink(targetPath, _storageClient.TargetContext.CurrentPath);
                            }
                            _storageClient.TargetContext = sPTargetContext;
                        }
                        else
                        {
                            isTaxonomyReplicationDone = true;

                            isRemoteFieldReplicated = await CreateWebLink(targetPath, _storageClient.TargetContext.CurrentPath);
                        }
                    }
                }
            } // If site gets migrated second time then login to site and replicate site column

            if (isRemoteFieldReplicated)
            {
                if (siteField == null)
                {
                    // No site column is mapped, so the owner field is recorded on the list before
                    // any replication runs.
                    SPRemoteFieldReplicationCreateWithCaching remoteFieldReplication = new SPRemoteFieldReplicationCreateWithCaching(_storageClient.TargetContext);
                    list.OwnerField = field;
                    if (!isTaxonomyReplicationDone)
                    {
                        remoteFieldReplication.ReplicationState = _storageClient.TargetContext.CurrentFieldReplicationState;

                        // The target list cache is refreshed before the caching replication runs,
                        // so that replication works from the current list state.
                        var targetList = await CacheTargetList(_storageClient.TargetContext.CurrentTargetListId);
                        
                        isRemoteFieldReplicated = await remoteFieldReplication.ReplicateRemoteFieldWithCaching(field, targetPath);
                    }

                    if (isRemoteFieldReplicated)
                    {
                        // Only Taxonomy fields go on to schema replication and linking. Any other
                        // kind returns false here, even after a successful replication above.
                        if (field.FieldTypeKind != FieldType.Taxonomy.ToString())
                            return false;

                        isRemoteFieldReplicated = await ReplicateSiteField(field, targetPath);

                        if (isRemoteFieldReplicated)
                        {
                            // The link uses the site field found again by internal name, so the
                            // node produced by the replication just done is the one picked up.
                            isRemoteFieldReplicated = await ManageSiteFieldLink(targetPath, _siteFields.FirstOrDefault(fieldInfo => fieldInfo.Name.Equals(field.InternalName, StringComparison.OrdinalIgnoreCase))); // Disambiguation for dual taxonomy replication

                            if (isRemoteFieldReplicated)
                            {
                                LogService.ActiveLogWriter.WriteInfo(Guid.Empty, Resources.ReplicationCompleted, Resources.TaxonomySiteColumnLinkWebInformation, new string[] { field.DisplayName });
                            }
                        }
                    }
                }
                else
                {
                    // A site column is already mapped, so only the group reassignment and term
                    // store checks are needed.
                    isRemoteFieldReplicated = await ManageSiteFieldLink(targetPath, siteField);

                    if (isRemoteFieldReplicated)
                    {
                        LogService.ActiveLogWriter.WriteInfo(Guid.Empty, Resources.ReplicationCompleted, Resources.TaxonomySiteColumnLinkInformation, new string[] { field.DisplayName });
                    }
                }
            }

            return isRemoteFieldReplicated;
        }

        /// <summary>
        /// Associates the lookup mapping between two lookup columns in different lists.
        /// </summary>
        /// <param name="list">List currently being replicated.</param>
        /// <param name="field">Field currently being replicated.</param>
        /// <param name="targetPath">Path to the remote web.</param>
        private async Task<bool> AssociateLookupMapping(ISPListInfo list, ISPFieldInfo field, string targetPath)
        {
            // Uses the shared claims context rather than the storage client's target context.
            var retrievedField = SPOnlineClaimsContext.CurrentContext.RetrieveTargetFieldInfo(targetPath, field.InternalName);
            // `LookupField` is used only when the retrieved object's runtime type declares a
            // property with that resource name and its value is non-null; otherwise the field's
            // own internal name is used.
            string leafRefName = retrievedField.GetType().GetProperties().Any(m => m.Name == Resources.LookupField) && retrievedField.LookupField.IsNotNull() ? retrievedField.LookupField : retrievedField.InternalName;
            ISPFieldInfo leafRefInfo = SPOnlineClaimsContext.CurrentContext.RetrieveTargetFieldInfo(targetPath, leafRefName);
            if (leafRefInfo.IsNotNull())
            {
                // Association happens only when the target lookup field does not name a lookup
                // list yet.
                if (string.IsNullOrWhiteSpace(leafRefInfo.SchemaXmlExtended.LookupListID))
                {
                    // The dependent field name is the `FieldAlias` attribute when it is present,
                    // otherwise the lookup field's static name; the loop below matches fields the
                    // same way.
                    var dependentFieldName = leafRefInfo.Attributes.AllKeys.Any(m => m == "FieldAlias") ? leafRefInfo.Attributes["FieldAlias"] : leafRefInfo.SchemaXmlExtended.LookupFieldStaticName;

                    var leafList = SPOnlineClaimsContext.CurrentContext.RetrieveTargetListInfo(targetPath, leafRefInfo.SchemaXmlExtended.LookupListStaticName);
                    Guid leafListId = Guid.Empty;

                    if (leafList.IsNotNull())
                        leafListId = leafList.Id;

                    // If the list cannot be found by static name, its id is looked up by path and
                    // a list info is built whose `Url` is the path's `AbsolutePath`.
                    if (leafListId == Guid.Empty)
                    {
                        leafListId = await GetTargetListIdWithFieldInfoByPath(targetPath);
                        leafList = new SPTargetListInfo { Id = leafListId, StaticName = leafRefInfo.SchemaXmlExtended.LookupListStaticName, Url = new Uri(targetPath).AbsolutePath };
                        TargetFieldInfo[] fields = await GetTargetFieldsByListId(leafListId);
                        List<ISPFieldInfo> fieldInfos = new List<ISPFieldInfo>();
                        // Each field of that list whose alias or lookup static name equals the
                        // dependent name is repointed at the list: its id and static name are
                        // rewritten when they differ, and `ListInformation.Url` inside its lookup
                        // JSON is replaced when present.
                        foreach (TargetFieldInfo fieldInfo in fields)
                        {
                            ISPFieldInfo fieldInfo2 = new SPFieldInfo(fieldInfo);
                            var fieldName = fieldInfo2.Attributes.AllKeys.Any(m => m == "FieldAlias") ? fieldInfo2.Attributes["FieldAlias"] : fieldInfo2.SchemaXmlExtended.LookupFieldStaticName;
                            if (fieldName != null && fieldName == dependentFieldName)
                            {
                                if (fieldInfo.SchemaXmlExtended.LookupListID != leafList.Id.ToString())
                                {
                                    fieldInfo.SchemaXmlExtended.LookupListID = leafList.Id.ToString();
                                    fieldInfo.SchemaXmlExtended.LookupListStaticName = leafList.StaticName;
                                }
                                if (fieldInfo.AllProperties.ContainsKey(Resources.LookupListDataJSON))
                                {
                                    var lookupJSONValue = fieldInfo.AllProperties[Resources.LookupListDataJSON];
                                    var lookupJSON = JsonConvert.DeserializeObject<dynamic>(lookupJSONValue);
                                    if (lookupJSON.ListInformation.Url != null)
                                        lookupJSON.ListInformation.Url = leafList.Url;
                                    fieldInfo.AllProperties[Resources.LookupListDataJSON] = JsonConvert.SerializeObject(lookupJSON);
                                }
                                fieldInfos.Add(fieldInfo2);
                            }
                        }
                        // Matched fields are sent in one `UpdateTargetFields` call, and only when
                        // at least one matched.
                        if (fieldInfos.Count > 0)
                            SPOnlineClaimsContext.CurrentContext.UpdateTargetFields(leafListId, fieldInfos.ToArray());
                    }

                    // If the id-based association fails, the method returns false before the
                    // managed property is associated.
                    if (!await AssociateLookupMapping(list.Id, field.InternalName, leafListId, leafRefInfo.SchemaXmlExtended.LookupFieldStaticName))
                        return false;
                    await AssociateLookupManagedProperty(list, leafRefInfo);
                    return true;
                }
            }

            // No association was made: the target lookup field is missing or already names its list.
            return false;
        }

        /// <summary>
        /// Opens a context for `targetPath`, which the using block disposes. In one round trip it
        /// loads the web's available fields and the fields of the list found by title. It then adds
        /// the first available field whose internal name matches, ignoring case, and sends the
        /// change in a second round trip. Any exception is logged through `LogService.Trace`, and
        /// the method returns false.
        /// </summary>
        private bool AddAvailableFieldToList(ISPListInfo list, ISPFieldInfo field, string targetPath)
        {
            try
            {
                using (ClientContext clientContext = SPOnlineClaimsContext.CurrentContext.CreateClientContext(targetPath))
                {
                    var web = clientContext.Web;
                    var targetList = web.Lists.GetByTitle(list.Title);
                    clientContext.Load(web.AvailableFields);
                    clientContext.Load(targetList, l => l.Fields);
                    clientContext.ExecuteQuery();
                    var availableField = web.AvailableFields.Where(f => string.Equals(f.InternalName, field.InternalName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                    targetList.Fields.Add(availableField);
                    clientContext.ExecuteQuery();
                }
                return true;
            }
            catch (Exception ex)
            {
                LogService.Trace(() => LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, ex.Message, new string[] { field.InternalName, list.Title, targetPath }));
            }
            return false;
        }

        /// <summary>
        /// Reads a validation element whose first child carries the message attribute named in
        /// resources and whose second child's text is the formula. Each child is turned back into a
        /// string and parsed again as an `XElement`. For example, a second child with text
        /// "=[End]&gt;[Start]" becomes the `ValidationFormula`.
        /// </summary>
        private FieldValidation ParseFieldValidation(XElement validationElement)
        {
            string validationMessage = string.Empty;
            string validationFormula = string.Empty;
            if (validationElement.Nodes() != null)
            {
                validationMessage = XElement.Parse(validationElement.FirstNode.ToString()).Attribute(Resources.ValidationMessageAttribute).Value;
                validationFormula = XElement.Parse(validationElement.FirstNode.NextNode.ToString()).Value;
            }
            return new FieldValidation() { ValidationMessage = validationMessage, ValidationFormula = validationFormula };
        }
    }
}
