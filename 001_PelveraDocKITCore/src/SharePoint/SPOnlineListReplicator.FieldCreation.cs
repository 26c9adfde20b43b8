/*
 * Copies one field definition from a source list onto a target list through SharePoint REST calls,
 * with the work centred on lookup fields. CreateFieldAsync takes one of two paths. A field whose
 * schema text contains the value from ata.itt() is served from a mapping already stored in
 * createdFields. Any other field goes through these steps: find its lookup list in the source web,
 * get the matching target list's ID via CreateSPListAsync, create the lookup field, record the new
 * field's ID, then merge the remaining settings onto it. So createdFields is shared state, and a
 * referencing field can succeed only after the field it names has been replicated. Failures are
 * logged and reported as false, not thrown.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.Linq;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// The result is true once the lookup field exists on the target, even if the later merge
        /// of its settings fails. It is false for base-type fields, for missing or uncreatable
        /// lookup lists, and for any failed request or thrown exception.
        /// </summary>
        private async Task<bool> CreateFieldAsync(ISPListInfo list, string targetPath, ISPFieldInfo field)
        {
            try
            {
                string reqReferenceId = string.Empty;

                // Fields with FromBaseType set make no request and fall through to the final
                // return false.
                if (!field.FromBaseType)
                {
                    // This block always returns, so the code below it only sees schemas without
                    // that text.
                    if (field.SchemaXml.Contains(ata.itt()))
                    {
                        try
                        {
                            XElement schema = XElement.Parse(field.SchemaXml);
                            
                            LookupFieldMapping fieldInfo = null;

                            // The text match is on the whole schema string, so the attribute
                            // itself may be absent or may not hold a GUID. Either case throws, is
                            // logged below and gives false. If the referenced field was never
                            // recorded, the lookup misses and the result is also false.
                            if (createdFields.TryGetValue(new Guid(schema.Attribute(ata.itt()).Value), out fieldInfo))
                            {                                
                                string lookupShowFieldHTML = await CreateSPLookupFieldIdValuePairAsync(targetPath, field.LookupShowField, fieldInfo);

                                // The request body is empty, and every value travels in the
                                // formatted URI.
                                HttpResponseMessage lookupFieldResponse = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(ata.lla(), targetPath, _listTitle, field.DisplayName, fieldInfo.TargetLookupFieldId, lookupShowFieldHTML));
                                using (lookupFieldResponse)
                                {
                                    // The response goes to the target context for digest caching
                                    // before its status is checked.
                                    this._storageClient.TargetContext.CacheFormDigestIfAvailable(lookupFieldResponse);
                                    return lookupFieldResponse.IsSuccessStatusCode;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llb(), ata.llc(), ex.Message);
                        }

                        return false;
                    }

                    // The lookup list is resolved in the source web by ID, and its title is what
                    // locates the counterpart on the target.
                    ISPListInfo lookupList = await list.ParentWeb.GetListAsync(field.LookupListID);

                    if (lookupList == null)
                    {
                        reqReferenceId = ata.lld();
                        this.operationError = reqReferenceId;

                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llb(), reqReferenceId, field.LookupListID, list.ParentWeb.Url);
                        return false;
                    }

                    // CreateSPListAsync returns Guid.Empty both when no entry is found and when
                    // the request throws.
                    Guid lookupListId = await
                        CreateSPListAsync(string.Format(ata.lle(), targetPath, lookupList.Title.Quoted()));

                    // A second attempt is made only for the title equal to ata.isf(), ignoring
                    // case, and it uses a URI built from targetPath alone.
                    if (lookupListId.Equals(Guid.Empty) && lookupList.Title.Equals(ata.isf(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ata.hki(), ata.llb(), lookupList.Url, lookupList.Title, ata.llf());

                        lookupListId = await
                            CreateSPListAsync(string.Format(ata.llg(), targetPath));
                    }

                    if (lookupListId.Equals(Guid.Empty))
                    {
                        reqReferenceId = ata.llh() + lookupList.Title + ata.Б();
                        // operationError is kept on the instance, so the last failure reason
                        // outlives this call.
                        this.operationError = reqReferenceId;

                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llb(), reqReferenceId, lookupList.Title, list.ParentWeb.Url);
                        return false;
                    }

                    // The body carries the required flag, FieldType.Lookup as an integer, the
                    // display name, the target list ID as text and the show field.
                    string createFieldBody = JsonConvert.SerializeObject(new RestRequest<RestLookupFieldParameters<RestMetadata<string>, bool, int, string, string, string>>
                    (new RestLookupFieldParameters<RestMetadata<string>, bool, int, string, string, string>
                    (
                        new RestMetadata<string>(ata.lli()),

                        field.Required,
                        (int)FieldType.Lookup,
                        field.DisplayName,
                        lookupListId.ToString(),
                        field.LookupShowField
                    )));

                    HttpResponseMessage lookupFieldCreationResponse = await RestApiHelper.CreateContentRequestAsync(createFieldBody, string.Format(ata.llj(), targetPath, _listTitle));
                    using (lookupFieldCreationResponse)
                    {
                        // On failure nothing is added to createdFields, so any later field that
                        // refers to this one will also return false.
                        if (!lookupFieldCreationResponse.IsSuccessStatusCode)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llb(), ata.llv(), field.DisplayName, list.ParentWeb.Url);
                            return false;
                        }

                        this._storageClient.TargetContext.CacheFormDigestIfAvailable(lookupFieldCreationResponse);

                        string defaultViewFieldSchemaXml = string.Empty;

                        if (!field.SchemaXml.Contains(ata.itt()))
                        {
                            try
                            {
                                // The create response is read as XML. The node value found under
                                // the entry is taken as the new field's ID text.
                                using (Stream fieldCreationResponse = await lookupFieldCreationResponse.Content.ReadAsStreamAsync())
                                {
                                    XPathDocument doc = new XPathDocument(fieldCreationResponse);
                                    XPathNavigator nav = doc.CreateNavigator();
                                    XPathNavigator entryNav = nav.SelectSingleNode(ata.к(), SPOnlineClaimsContext.DefaultNamespaces);
                                    defaultViewFieldSchemaXml = entryNav.SelectSingleNode(ata.л(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();

                                    Guid lookupFieldId = Guid.Empty;

                                    if (!string.IsNullOrWhiteSpace(defaultViewFieldSchemaXml))
                                    {
                                        // Only text that parses as a GUID is recorded, keyed by
                                        // the source field ID and paired with the target list ID.
                                        // Later referencing fields resolve through that key.
                                        if (Guid.TryParse(defaultViewFieldSchemaXml, out lookupFieldId))
                                        {
                                            createdFields.Add(field.ID, new LookupFieldMapping(lookupListId, lookupFieldId));
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Errors while reading the response are logged but do not fail the
                                // method. If the ID text was never read, the method returns true
                                // without merging settings.
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llb(), ata.llk(), field.DisplayName, ex.Message);
                            } 
                        }

                        if (!string.IsNullOrWhiteSpace(defaultViewFieldSchemaXml))
                        {
                            XElement fieldSchemaXml = XElement.Parse(field.SchemaXml);
                            bool allowMultiValues = false;

                            // Convert.ToBoolean accepts "True" or "False" in any case. Other text
                            // throws and reaches the outer handler, so the method returns false
                            // although the field was already created.
                            if (fieldSchemaXml.Attribute(ata.lll()) != null)
                                allowMultiValues = Convert.ToBoolean(fieldSchemaXml.Attribute(ata.lll()).Value);

                            int selectionType = 0;
                            string multiChoiceType = string.Empty;
                            
                            if (fieldSchemaXml.Attribute(ata.llm()) != null)
                            {
                                multiChoiceType = fieldSchemaXml.Attribute(ata.llm()).Value;
                            }

                            // An attribute equal to ata.lln() gives 2, one equal to ata.llo()
                            // gives 1, and a missing or different value leaves 0.
                            if (multiChoiceType == ata.lln())
                            {
                                selectionType = 2;
                            }
                            else if (multiChoiceType == ata.llo())
                            {
                                selectionType = 1;
                            }

                            // NullValueHandling.Ignore leaves null properties, such as a null
                            // Description, out of the merge body. The eighth argument is always
                            // false.
                            var updateBody = JsonConvert.SerializeObject(
                                new RestLookupFieldUpdate<RestMetadata<string>, int, string, bool, bool, bool, bool, bool, int>(
                                    new RestMetadata<string>(ata.llp()),
                                    (int)FieldType.Lookup,
                                    field.Description,
                                    field.Hidden,
                                    field.ReadOnlyField,
                                    field.Required,
                                    allowMultiValues,
                                    false,
                                    selectionType)
                                , Formatting.None, new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore });

                            // The merge targets the new field addressed by the ID text read from
                            // the create response.
                            HttpResponseMessage lookupFieldUpdationResponse = await RestApiHelper.MergeContentRequestAsync(updateBody, string.Format(ata.llq(), targetPath, _listTitle, defaultViewFieldSchemaXml));
                            using (lookupFieldUpdationResponse)
                            {
                                if (lookupFieldUpdationResponse.IsSuccessStatusCode)
                                {
                                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(field.FieldTypeKind));

                                    this._storageClient.TargetContext.CacheFormDigestIfAvailable(lookupFieldUpdationResponse);
                                    reqReferenceId = ata.lhw();
                                }
                                else
                                {
                                    // A failed merge is only logged, and the method still returns
                                    // true.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llr(), targetPath, field.DisplayName, ata.lls(), lookupFieldUpdationResponse.ReasonPhrase);
                                    reqReferenceId = ata.llt();
                                }
                            }
                        }
                        else
                        {
                            // The field exists, but none of its settings beyond the create body
                            // were applied.
                            reqReferenceId = ata.llu();
                        }

                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                // This catch covers schema parse errors, lookup list retrieval and the create
                // request itself.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.llb(), ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Despite its name, this requests the given URI and reads a GUID from each matched entry.
        /// With several entries the last one wins, and with none Guid.Empty is returned. Any
        /// exception is logged with the URI and also yields Guid.Empty.
        /// </summary>
        private async Task<Guid> CreateSPListAsync(string requestUri)
        {
            Guid listId = Guid.Empty;

            try
            {
                XPathDocument doc = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(requestUri, true);
                XPathNavigator nav = doc.CreateNavigator();

                foreach (XPathNavigator entryNav in nav.Select(ata.к(), SPOnlineClaimsContext.DefaultNamespaces))
                {
                    // A node value that is not a GUID makes the constructor throw, which ends the
                    // loop and leaves the result as it was before that entry.
                    listId = new Guid(entryNav.SelectSingleNode(ata.л(), SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(ata.Қ()).Value);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.lkz(), requestUri, ex.Message);
            }

            return listId;
        }
    }
}
