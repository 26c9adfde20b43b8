/*
 * Resolves a Business Data Connectivity field value to an external entity instance through the
 * SharePoint client object model. It then fills Result with the instance's display value, its
 * encoded identifier and one entry for each secondary field. InterpretAsync picks the path from
 * RawValue. A value containing "|" is split into an instance key property name and value and
 * looked up through a filter; any other value is used as the identifier itself. Both lookup
 * methods open their own ClientContext on the parent web URL, log every exception and return false
 * instead of throwing. PopulateRelatedData runs only after a lookup succeeds, and it relies on the
 * two entries the constructor creates.
 */
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;
using Microsoft.SharePoint.Client;
using System;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        private sealed partial class BusinessDataFieldInterpreter : InterpreterBase
        {
            /// <summary>
            /// Entry 0 comes from the base class. This adds entry 1 for the related field, named by
            /// its XML-decoded PropertyName, and PopulateRelatedData later writes the encoded
            /// entity ID into it.
            /// </summary>
            public BusinessDataFieldInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
              : base(field, interpreter)
            {
                this.Result.Properties[0].Type = Schemas.DeploymentManifest.SPDictionaryEntryValueType.String;
                this.Result.Properties.Add(new Schemas.DeploymentManifest.DictionaryEntry()
                {
                    Name = global::System.Xml.XmlConvert.DecodeName(field.RelatedFieldCache.PropertyName),
                    Access = Schemas.DeploymentManifest.SPDictionaryEntryAccess.ReadWrite
                });
                this.Result.Fields.Add(new Schemas.DeploymentManifest.SPField()
                {
                    Name = field.RelatedFieldCache.InternalName,
                    FieldId = field.RelatedFieldCache.ID
                });
                // The type is set only after the Add, because index 1 exists only from that point
                // on.
                this.Result.Properties[1].Type = Schemas.DeploymentManifest.SPDictionaryEntryValueType.LongText;
            }
            protected override System.Threading.Tasks.Task InterpretAsync()
            {
                // Runs on the thread pool because both lookup methods block on synchronous
                // ExecuteQuery calls.
                return System.Threading.Tasks.Task.Run(() =>
                {
                    string id;
                    EntityInstance instance;
                    if (RawValue.Contains("|"))
                    {
                        string instanceKeyPropertyName;
                        string instanceKeyPropertyValue;
                        // If the helper can't split the key, RawValue is split on ':' and its
                        // first two parts are used, so "Key:42" gives the name "Key" and the value
                        // "42".
                        if (!this.TrySplitInstanceKeyParts(RawValue.ToString(), out instanceKeyPropertyName, out instanceKeyPropertyValue))
                        {
                            //Use legacy split. May happen in some cases.
                            var instanceKeyParts = RawValue.Split(':');
                            instanceKeyPropertyName = instanceKeyParts[0];
                            instanceKeyPropertyValue = instanceKeyParts[1];
                        }
                        if (TryGetfieldValuesByInstanceKey(instanceKeyPropertyName, instanceKeyPropertyValue, out id, out instance))
                        {
                            this.PopulateRelatedData(id, instance);
                            this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                            this.Result.Status = SPMetadataStatus.Valid;
                        }
                        else
                        {
                            // A missing external instance makes the field Invalid, which is
                            // stricter than the Warning used for missing lookup items.
                            this.Result.ErrorCode = SPMetadataErrorCode.NotFound;
                            this.Result.Status = SPMetadataStatus.Invalid;
                            this.Result.Message = this.FormatMessage(Resources.UxResources.MsgLobInstanceNotFound);
                        }
                    }
                    else
                    {
                        if (this.TryGetFieldValues(out id, out instance))
                        {
                            this.PopulateRelatedData(id, instance);
                            this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                            this.Result.Status = SPMetadataStatus.Valid;
                        }
                        else
                        {
                            this.Result.ErrorCode = SPMetadataErrorCode.NotFound;
                            this.Result.Status = SPMetadataStatus.Invalid;
                            this.Result.Message = this.FormatMessage(Resources.UxResources.MsgLobInstanceNotFound);
                        }
                    }
                });

            }
            /// <summary>
            /// Takes two round trips. The first loads the entity's identifiers and its LOB system
            /// instances; the second loads the single instance found by identity and also resolves
            /// the encoded ID.
            /// </summary>
            private bool TryGetFieldValues(out string idValue, out EntityInstance entityInstance)
            {
                //Declaring paramaters.
                bool returnValue = false;
                idValue = string.Empty;
                entityInstance = null;

                //Get value.
                try
                {
                    using (var clientContext = Interpreter.context.CreateClientContext(Interpreter.listCache.ParentWeb.Url))
                    {
                        try
                        {
                            //Call CSOM.
                            var entity = clientContext.Web.GetEntity(this.Field.LobEntityNamespace, this.Field.LobEntityName);
                            var identifiers = entity.GetIdentifiers();
                            var instances = entity.GetLobSystem().GetLobSystemInstances();

                            clientContext.Load(identifiers);
                            clientContext.Load(instances);
                            clientContext.ExecuteQuery();


                            //Convert instance Id

                            var identifier = identifiers.FirstOrDefault();

                            // RawValue is converted to the CLR type named by the first identifier,
                            // so "42" becomes an Int32 when the type is "System.Int32"; a type
                            // name that Type.GetType can't resolve makes ChangeType throw, and the
                            // method then returns false.
                            object id = RawValue;
                            if (identifier != null)
                            {
                                var valueType = Type.GetType(identifier.IdentifierType);
                                id = Convert.ChangeType(RawValue, valueType);
                            }

                            // The encoded ID is a client result whose Value can be read only after
                            // the ExecuteQuery below, which is why idValue is assigned after that
                            // call.
                            var idValueResult = Microsoft.BusinessData.Infrastructure.EntityInstanceIdEncoder.EncodeEntityInstanceId(clientContext, new object[] { id });

                            // Always uses the first LOB system instance; an empty collection
                            // throws and is logged by the inner catch.
                            var instance = instances[0];
                            var entityIdentity = new EntityIdentity(clientContext, new object[] { id });

                            //Call CSOM
                            entityInstance = entity.FindSpecificDefault(entityIdentity, instance);
                            clientContext.Load(entityInstance);
                            clientContext.ExecuteQuery();


                            //Setting values.
                            idValue = idValueResult.Value;
                            // True only after both queries have succeeded.
                            returnValue = true;
                        }
                        catch (Exception exc)
                        {
                            // The inner catch handles query failures; the outer catch also covers
                            // a failure inside CreateClientContext.
                            entityInstance = null;
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.UxResources.TitleSPMetadataInterpreter
                                , Resources.UxResources.MsgUnableGetLobItem, new[] { exc.Message });
                        }
                    }

                }
                catch (Exception exc)
                {
                    entityInstance = null;
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.UxResources.TitleSPMetadataInterpreter
                        , Resources.UxResources.MsgUnableGetLobItemError, new[] { exc.Message });
                }

                return returnValue;
            }

            /// <summary>
            /// Sets the key property value on the entity's "ReadItemFilter" filter and runs a
            /// filtered find. It takes the identifier from the last instance returned and encodes
            /// it, and returns false with a log entry when there is no identifier or no matching
            /// instance.
            /// </summary>
            private bool TryGetfieldValuesByInstanceKey(string instanceKeyPropertyName, string instanceKeyPropertyValue, out string idValue, out EntityInstance entityInstance)
            {
                //Declaring paramaters.
                bool returnValue = false;
                idValue = string.Empty;
                entityInstance = null;

                //Get value.
                try
                {
                    using (var clientContext = Interpreter.context.CreateClientContext(Interpreter.listCache.ParentWeb.Url))
                    {
                        try
                        {
                            //Call CSOM.
                            var entity = clientContext.Web.GetEntity(this.Field.LobEntityNamespace, this.Field.LobEntityName);

                            var filterName = "ReadItemFilter";

                            var filters = entity.GetFilters(filterName);
                            var instances = entity.GetLobSystem().GetLobSystemInstances();
                            var identifiers = entity.GetIdentifiers();

                            clientContext.Load(identifiers);
                            clientContext.Load(filters);
                            clientContext.Load(instances);
                            clientContext.ExecuteQuery();


                            // The filter value can only be set after the first ExecuteQuery has
                            // loaded the filters; 0 is the value index passed to SetFilterValue.
                            filters.SetFilterValue(instanceKeyPropertyName, 0, instanceKeyPropertyValue);

                            var instance = instances[0];
                            var lobEntityInstanceCollection = entity.FindFiltered(filters, filterName, instance);
                            clientContext.Load(lobEntityInstanceCollection);
                            clientContext.ExecuteQuery();

                            //Convert instance Id
                            var identifier = identifiers.FirstOrDefault();

                            if (identifier == null)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.UxResources.MsgSPFieldNotPopulated, Resources.UxResources.MsgLobFieldMissingIdentifier,
                                    this.Field.DisplayName, this.Field.LobEntityNamespace, this.Field.LobEntityName, Resources.UxResources.StrLobInstanceKeyPropertyName);
                                // The early return still disposes the context through using, and
                                // idValue stays empty.
                                return false;
                            }

                            // When several instances match, the last one is used.
                            entityInstance = lobEntityInstanceCollection.LastOrDefault();

                            if (entityInstance == null)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.UxResources.MsgSPFieldNotPopulated, Resources.UxResources.MsgLobFieldMissingIdentifier,
                                    this.Field.DisplayName, this.Field.LobEntityNamespace, this.Field.LobEntityName, Resources.UxResources.StrLobInstanceKeyPropertyValue);
                                return false;
                            }

                            // The raw ID is the instance's field value whose key equals the
                            // identifier's name; it is null when there is no such key.
                            var id = entityInstance.FieldValues.Where(i => string.Equals(i.Key, identifier.Name))
                                .Select(i => i.Value).FirstOrDefault();


                            if (identifier != null)
                            {
                                var valueType = Type.GetType(identifier.IdentifierType);
                                id = Convert.ChangeType(id, valueType);
                            }

                            var valueResult = Microsoft.BusinessData.Infrastructure.EntityInstanceIdEncoder.EncodeEntityInstanceId(clientContext, new object[] { id });
                            // Needed so that valueResult.Value holds the encoded ID before it is
                            // read.
                            clientContext.ExecuteQuery();
                            //Setting values.
                            idValue = valueResult.Value;
                            returnValue = (entityInstance != null && lobEntityInstanceCollection != null) ? true : false;

                        }
                        catch (Exception exc)
                        {
                            entityInstance = null;
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.UxResources.MsgSPFieldNotPopulated
                                , Resources.UxResources.MsgUnableGetLobItem, new[] { exc.Message });
                        }
                    }

                }
                catch (Exception exc)
                {
                    entityInstance = null;
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.UxResources.MsgSPFieldNotPopulated
                        , Resources.UxResources.MsgUnableGetLobItemByValue, new[] { exc.Message });
                }
                return returnValue;
            }

            /// <summary>
            /// Copies the field value named by Field.BdcField into entry 0 and the encoded ID into
            /// entry 1. It then appends one property and one field for each secondary field, in the
            /// order of SecondaryFields.
            /// </summary>
            private void PopulateRelatedData(string id, EntityInstance entityInstance)
            {
                var fieldCollection = this.Field.SecondaryFields;

                //Setting value to actual field.
                var bdcFieldValue = entityInstance.FieldValues.Where(l => string.Equals(l.Key, Field.BdcField)).FirstOrDefault();
                // When the BdcField key is missing, FirstOrDefault returns a default pair with a
                // null Value, so entries 0 and 1 are left as they were.
                if (bdcFieldValue.Value != null)
                {
                    this.Result.Properties[0].Value = bdcFieldValue.Value.ToString();
                    this.Result.Fields[0].Value = bdcFieldValue.Value.ToString();
                    this.Result.Properties[1].Value = id;
                    this.Result.Fields[1].Value = id;
                    this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                    this.Result.Status = SPMetadataStatus.Valid;
                }

                foreach (var field in fieldCollection)
                {
                    try
                    {
                        // The decoded internal name is split on ':' and the part after the first
                        // colon is used if there is one, so a decoded "Prefix:{City}" gives
                        // "{City}".
                        var internalName = System.Xml.XmlConvert.DecodeName(field.InternalName).Split(':');

                        var encodedFieldInternalName = string.Empty;

                        if (internalName.Length > 1)
                        {
                            encodedFieldInternalName = internalName[1].Trim();
                        }
                        else
                        {
                            encodedFieldInternalName = internalName.FirstOrDefault().Trim();
                        }

                        // The match is made against the key wrapped in braces, so "{City}" matches
                        // the instance key "City"; a name without braces never matches.
                        var kvp = entityInstance.FieldValues.Where(i => string.Equals("{" + i.Key + "}", encodedFieldInternalName)).FirstOrDefault();

                        // An entry is added even when nothing matches; its value is then the empty
                        // string.
                        this.Result.Properties.Add(new Schemas.DeploymentManifest.DictionaryEntry()
                        {
                            Name = System.Xml.XmlConvert.DecodeName(field.InternalName),
                            Access = Schemas.DeploymentManifest.SPDictionaryEntryAccess.ReadWrite
                            ,
                            Value = kvp.Value == null ? string.Empty : kvp.Value.ToString()
                        });
                        this.Result.Fields.Add(new Schemas.DeploymentManifest.SPField()
                        {
                            Name = field.InternalName,
                            FieldId = field.ID,
                            Value = kvp.Value == null ? string.Empty : kvp.Value.ToString()
                        });

                    }
                    catch (Exception exc)
                    {
                        // A failure on one secondary field is logged with the ID and the field
                        // name and skipped, so the other fields are still filled.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.UxResources.MsgSPFieldNotPopulated
                            , Resources.UxResources.MsgLogFieldNotPopulated, id, field.DisplayName, exc.Message);
                    }
                }
            }
        }
    }
}
