/*
 * Copies list metadata fields and list views from a source list into a target SharePoint Online
 * list. ReplicateListFieldAsync builds a managed metadata field schema, takes the object identity
 * element out of it and posts a field-creation request. UpdateListFieldAsync tries a merge first;
 * otherwise it adds the field through REST and then patches its numeric range and title.
 * ReplicateListViewAsync records each titled source view as a WebPartManager entry in the shared
 * _storageClient list. Instance state such as targetListId, TargetListTitle and TargetWebId must
 * be set before these run, and _targetTermSets is overwritten on every field replication.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using Newtonsoft.Json;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Properties;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Asynchronously creates metadata field in target list.
        /// </summary>
        public async Task<bool> ReplicateListFieldAsync(string targetPath, ISPListInfo list, ISPFieldInfo field)
        {
            try
            {
                // Term set information is reloaded from a new client context on every call; if it
                // comes back null, no request is made and the method returns false.
                this._targetTermSets = this.PersistTermSetInformation(SPOnlineClaimsContext.CurrentContext.CreateClientContext());

                if (this._targetTermSets != null)
                {
                    SPOnlineClaimsContext targetOnlineContext = SPOnlineClaimsContext.CurrentContext;
                    // The web document is read only to get its server-relative URL, which then
                    // addresses the web cache and the list lookup.
                    XPathDocument webDocument = await targetOnlineContext.GetDocumentAsync(string.Format(ApiEnum.GetWeb.ToDescription(), targetPath), true);

                    XPathNavigator webDocumentNavigator = webDocument.CreateNavigator().SelectSingleNode(ApiEnum.Element.ToDescription(), SPOnlineClaimsContext.DefaultNamespaces);
                    string webUrl = webDocumentNavigator.SelectSingleNode(ApiEnum.ServerRelativeURL.ToDescription(), SPOnlineClaimsContext.DefaultNamespaces).Value;
                    SPWebCache webCache = await targetOnlineContext.GetWebAsync(webUrl);

                    XPathDocument listDocument = await targetOnlineContext.GetDocumentAsync(string.Format(ApiEnum.GetList.ToDescription(), webUrl), true);
                    XPathNavigator listDocumentNavigator = listDocument.CreateNavigator().SelectSingleNode(ApiEnum.Element.ToDescription(), SPOnlineClaimsContext.DefaultNamespaces);
                    // A list Id that is not a valid GUID throws here, and the outer catch logs it
                    // and returns false. This local is passed to schema generation, while the
                    // create request below builds its URL from the instance field targetListId.
                    Guid targetListId = new Guid(listDocumentNavigator.SelectSingleNode(ApiEnum.Id.ToDescription(), SPOnlineClaimsContext.DefaultNamespaces).Value);

                    SPFieldCreatorInfo fieldCreator = new SPFieldCreatorInfo(list, list.Title, this._targetTermSets);
                    XElement xml = await fieldCreator.GenerateFieldSchemaAsync(field, webCache.ID, targetListId);

                    // A null schema means the field could not be mapped to an available target
                    // term set. The error message names the source term set, and no request is
                    // sent.
                    if (xml == null)
                    {
                        TermSetInfo sourceTermeSet = await list.ParentWeb.GetTermSetAsync(field);
                        this.ErrorMessage = Resources.FieldNotCreatedErrorMessage + sourceTermeSet.TermSetName + Resources.TermNotAvailableErrorMessage;
                        return false;
                    }
                    else
                    {
                        // Stays empty when no child element carries the ObjectIdentity attribute,
                        // and the empty string is then sent in the request body.
                        string objectIdentity = string.Empty;

                        using (IEnumerator<XElement> elementQuery = xml.Elements().GetEnumerator())
                        {
                            while (elementQuery.MoveNext())
                            {
                                XElement element = elementQuery.Current;

                                // Only the first child with an ObjectIdentity attribute is used,
                                // because the loop breaks after it.
                                if (element.Attribute(ApiEnum.ObjectIdentity.ToDescription()) != null)
                                {
                                    XmlDocument document = new XmlDocument();
                                    XmlReader reader = element.CreateReader();
                                    reader.MoveToContent();
                                    // ReadNode turns the XElement into an XmlNode so that OuterXml
                                    // gives the element's full markup, including its children.
                                    objectIdentity = document.ReadNode(reader).OuterXml;
                                    break;
                                }
                            }
                        }
                        // The JSON body wraps the field creation metadata type, the constant 8 and
                        // the object identity markup.
                        string content = JsonConvert.SerializeObject(new RestRequest<RestFieldParameters<RestMetadata<string>, int, string>>(new RestFieldParameters<RestMetadata<string>, int, string>(new RestMetadata<string>(ApiEnum.FieldCreationInformation.ToDescription()), 8, objectIdentity)));

                        var httpResponse = await RestApiHelper.CreateContentRequestAsync(content, string.Format(Pelvera.DocKIT.UX.View.ApiEnum.CreateField.ToDescription(), targetPath, this.targetListId));

                        if (httpResponse.IsSuccessStatusCode)
                        {
                            // After a successful create, TermSetOpen is called on the target term
                            // set only when the source term set is open and the target one is not.
                            if (fieldCreator.SourceTermSetIsOpened && !fieldCreator.TargetTermSetIsOpened)
                            {
                                //Generate Term id for replicated termset..
                                this.TermSetOpen(SPOnlineClaimsContext.CurrentContext.CreateClientContext(), true, fieldCreator.TermStoreGUID, fieldCreator.TermSetGUID);
                            }

                            // A non-success status does not return here; it falls through to the
                            // final return false without being logged.
                            return httpResponse.IsSuccessStatusCode;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, and the method then returns false.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.WriteLogSection.List.ToDescription(), Resources.ListMetadataReplicationErrorMessage, ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Asynchronously creates or updates metadata field in target list.
        /// </summary>
        public async Task<bool> UpdateListFieldAsync(string targetPath, ISPFieldInfo field)
        {
            // Starts false and is combined with later results using &&, so any failed follow-up
            // request makes the final result false.
            bool isUpdated = false;

            try
            {
                // A successful merge ends the method at once, and the add, range and title steps
                // are skipped.
                if (await this.MergeListFieldAsync(targetPath, field))
                {
                    return true;
                }

                fieldTypeKindInterpreter fieldPayload = fieldTypeKindInterpreter.GetLiteral(field);
                // InterpretAsync fills Result for the field's type kind, and Result becomes the
                // body of the add request.
                await fieldPayload.InterpretAsync(field.FieldTypeKind);

                using (HttpResponseMessage createResponse = await RestApiHelper.CreateContentRequestAsync(JsonConvert.SerializeObject(fieldPayload.Result), string.Format(ApiEnum.AddField.ToDescription(), targetPath)))
                {
                    isUpdated = createResponse.IsSuccessStatusCode;

                    // Range limits are applied only to Number and Currency fields. Other kinds go
                    // straight to the title update.
                    if (field.FieldTypeKind == BuiltInFieldTypes.Number || field.FieldTypeKind == BuiltInFieldTypes.Currency)
                    {
                        // Malformed SchemaXml throws, and the outer catch then returns the add
                        // result already stored in isUpdated.
                        XElement document = XElement.Parse(field.SchemaXml);
                        double minValue = 0;
                        double maxValue = 0;
                        bool setUserRange = false;

                        if (document.Attribute(ApiEnum.SetUserRange.ToDescription()) != null)
                        {
                            // Convert.ToBoolean accepts "true" or "false" in any letter case; any
                            // other text throws FormatException.
                            setUserRange = Convert.ToBoolean(document.Attribute(ApiEnum.SetUserRange.ToDescription()).Value);
                        }
                        if (document.Attribute(ApiEnum.StaticMinValue.ToDescription()) != null)
                        {
                            minValue = Convert.ToDouble(document.Attribute(ApiEnum.StaticMinValue.ToDescription()).Value);
                        }
                        if (document.Attribute(ApiEnum.StaticMaxValue.ToDescription()) != null)
                        {
                            maxValue = Convert.ToDouble(document.Attribute(ApiEnum.StaticMaxValue.ToDescription()).Value);
                        }

                        string fieldType = field.FieldTypeKind == BuiltInFieldTypes.Number ? ApiEnum.NumberFieldType.ToDescription() : ApiEnum.CurrencyFieldType.ToDescription();

                        // With SetUserRange true, both bounds are multiplied by 100: Max 0.75 and
                        // Min 0.1 are sent as 75 and 10. No range update is sent when the maximum
                        // is missing, zero or negative.
                        if (setUserRange && maxValue > 0)
                        {
                            using (var streamResponse = await RestApiHelper.MergeContentRequestAsync(JsonConvert.SerializeObject(new ContentRangeUpdatePayload<RestMetadata<string>, double, double, bool>(
                                new RestMetadata<string>(fieldType),
                                maxValue * 100,
                                minValue * 100,
                                field.EnforceUniqueValues))
                            , string.Format(ApiEnum.GetField.ToDescription(), targetPath, field.DisplayName)))
                            {
                                // The range update addresses the field by display name, whereas
                                // the title update below uses the internal name.
                                isUpdated = isUpdated && streamResponse.IsSuccessStatusCode;
                            }
                        }
                        else if (!setUserRange && maxValue > 0)
                        {
                            // Without SetUserRange, the bounds are sent unchanged: Max 500 and Min
                            // 10 stay 500 and 10.
                            using (var streamResponse = await RestApiHelper.MergeContentRequestAsync(JsonConvert.SerializeObject(new ContentRangeUpdatePayload<RestMetadata<string>, double, double, bool>(
                                new RestMetadata<string>(fieldType),
                                maxValue,
                                minValue,
                                field.EnforceUniqueValues))
                            , string.Format(ApiEnum.GetField.ToDescription(), targetPath, field.DisplayName)))
                            {
                                isUpdated = isUpdated && streamResponse.IsSuccessStatusCode;
                            }
                        }
                    }

                    // set default title for the synced fields.
                    try
                    {
                        // The target field's title is reset to the source display name, because
                        // creation may give the field a different title.
                        var payload = field.DisplayName;
                        using (var httpResponse = await RestApiHelper.MergeContentRequestAsync(JsonConvert.SerializeObject(new TitleUpdatePayload<RestMetadata<string>, string>(
                            new RestMetadata<string>(fieldTypeKindInterpreter.GetFieldTypeForUpdatingTitle(field)),
                            payload))
                        , string.Format(ApiEnum.GetField.ToDescription(), targetPath, field.InternalName)))
                        {
                            // A failed title update makes the overall result false even if the add
                            // and range steps succeeded.
                            isUpdated = isUpdated && httpResponse.IsSuccessStatusCode;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Title-update failures are caught here so that they do not reach the
                        // outer handler. isUpdated keeps its earlier value and the field name is
                        // logged.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.WriteLogSection.List.ToDescription(), Resources.ListMetadataUpdateErrorMessage, Resources.ListMetadataFieldTitleUpdateException + field.DisplayName + Resources.MetadataErrorOccuredMessageEnding, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.WriteLogSection.List.ToDescription(), Resources.ListMetadataUpdateErrorMessage, ex.Message);
            }
            return isUpdated;
        }

        /// <summary>
        /// Asynchronously replicates list view.
        /// </summary>
        public async Task ReplicateListViewAsync(ISPListInfo list)
        {
            // Every recorded entry uses the cached target list URL as its target URL.
            string targetPath = this.TargetListCache.Url;
            // GetViewsAsync runs the callback once per source view and passes the storage client's
            // cancellation token.
            await list.GetViewsAsync(async (view) =>
            {
                // Views without a title are skipped and never recorded.
                if (!string.IsNullOrEmpty(view.Title))
                {
                    // The view is mounted before its Url is read and before it is stored as
                    // ViewInfo in the new entry.
                    await view.MountAsync();

                    // An entry is added only when no existing entry has both its source and target
                    // view URL equal to this view's URL, so repeated runs do not duplicate views.
                    if ((_storageClient._webPartDetails.Where(wmanager => wmanager.TargetViewUrl == view.Url && wmanager.SourceViewUrl == view.Url).Count()) == 0)
                    {
                        // Source and target view URLs are both set to the source view URL, and
                        // TargetViewId is left empty.
                        _storageClient._webPartDetails.Add(new WebPartManager
                        {
                            SourceUrl = list.ParentWeb.Url,
                            SourceListId = list.Id.ToString(),
                            SourceViewUrl = view.Url,
                            TargetUrl = targetPath,
                            TargetListId = this.targetListId,
                            TargetViewUrl = view.Url,
                            TargetViewId = String.Empty,
                            ViewInfo = view,
                            SourceListTitle = list.Title,
                            SourceListUrl = list.Url,
                            TargetListTitle = this.TargetListTitle,
                            TargetListUrl = this.TargetListServerRelativeUrl,
                            SourceWebId = list.ParentWeb.ID.ToString(),
                            TargetWebId = this.TargetWebId
                        });
                    }
                }
            }, _storageClient.Token);

        }

    }
}
