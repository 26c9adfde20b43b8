/*
 * Turns raw SharePoint field values into the readable and writable value pairs held in each
 * renderer's Result, for Business Data Connectivity fields and for single-value and multi-value
 * managed metadata fields. Every renderer's constructor fills a second property and SPField slot
 * from the field's related field cache. InterpretAsync then runs the lookup on the thread pool and
 * writes slot 0 (the readable text) and slot 1 (the identifier or label-and-GUID text), followed
 * by ErrorCode, Status and Message. Managed metadata lookups go through a TaxonomyService built
 * per renderer. When the settings allow fill-in, a term path that is not found can be created
 * under its deepest existing ancestor.
 */
using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        private sealed partial class SPContentTypeRenderer : InterpreterBase
        {
            #region Renderer Implementation
            /// <summary>
            /// Removes the key '_api/Web/Lists(guid'Ba8780ee-cf6d-4416-bfc9-59f495db6bc9')" from the value '_api/Web/Lists(guid'Ba8780ee-cf6d-4416-bfc9-59f495db6bc9')/Items(19)'
            /// and returns 19 as value.
            /// </summary>
            private bool RemoveKeyFromValue(string value, out string key, out string result)
            {
                // stats becomes true only when a split succeeds, so a value that matches neither
                // form returns false with empty key and result.
                bool stats = false; key = string.Empty; result = string.Empty;

                // The URL form is taken only when the value starts with Resources.ContentTypeUrl
                // and also contains Resources.ContentTypeUrlSeperator; any other value falls
                // through to the colon split below.
                if (value.StartsWith(Resources.ContentTypeUrl, StringComparison.InvariantCultureIgnoreCase) &&
                    value.LastIndexOf(Resources.ContentTypeUrlSeperator, StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    try
                    {
                        // The last occurrence of the separator is used, so any earlier match
                        // inside the key is kept in the key.
                        int index = value.LastIndexOf(Resources.ContentTypeUrlSeperator, StringComparison.InvariantCultureIgnoreCase);
                        // result is the text from seven characters past the separator's start to
                        // the end, and key is the text from offset 7 up to the separator. If the
                        // separator starts before offset 7, Substring throws, the error is logged
                        // and false is returned.
                        result = value.Substring(index + 7);
                        key = value.Substring(7, index - 7);
                        stats = true;
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SPMISPContentTypeRendererGetKeyResult, Resources.EntryExit, exception.Message);
                    }
                }
                else
                {
                    // Check to see if it there is a : in it. 
                    // remove the value before the : into key and the after into result.

                    try
                    {
                        // Only the first colon splits the value: "Dept:Sales:East" gives key
                        // "Dept" and result "Sales:East". A leading colon gives an empty key, and
                        // that still counts as a success.
                        int index = value.IndexOf(':');
                        if (index > -1)
                        {
                            key = value.Substring(0, index);
                            result = value.Substring(index + 1);
                            stats = true;
                        }
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SPMISPContentTypeRendererGetKeyResult, Resources.EntryExit, exception.Message);
                    }
                }

                // Failures in either branch are logged and reported as false, never thrown.
                return stats;
            }
            #endregion
        }
        /// <summary>
        /// SPExternalDataRenderer resolves a Business Data Connectivity identifier into the external item,
        /// its display value and the values of the related secondary fields.
        /// </summary>
        private sealed class SPExternalDataRenderer : InterpreterBase
        {
            #region Class Implementation
            /// <summary>
            /// Slot 0 comes from the base class. Slot 1 is appended here for the related field and
            /// is filled later with the BDC identifier. Secondary fields are appended after it
            /// during rendering, so they start at index 2.
            /// </summary>
            public SPExternalDataRenderer(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
                Result.Properties.Add(new DictionaryEntry { Name = XmlConvert.DecodeName(field.RelatedFieldCache.PropertyName), Access = SPDictionaryEntryAccess.ReadWrite });
                Result.Fields.Add(new SPField { Name = field.RelatedFieldCache.InternalName, FieldId = field.RelatedFieldCache.ID });
                Result.Properties[1].Type = SPDictionaryEntryValueType.LongText;
            }

            /// <summary>
            /// Lookup failures do not reach the caller as exceptions. Both a false result from
            /// TryFindEntityInstance and any exception while rendering give NotFound, Invalid and
            /// the same not-found message.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(
                    () =>
                    {
                        string identifier = string.Empty;
                        try
                        {
                            identifier = RawValue;
                            EntityInstance instance = null;
                            // The identifier set on the line above is replaced by the out
                            // parameter, which is RawValue on success and empty on failure.
                            if (TryFindEntityInstance(out identifier, out instance))
                            {
                                RenderEntityInstance(identifier, instance);
                                Result.ErrorCode = SPMetadataErrorCode.NoError;
                                Result.Status = SPMetadataStatus.Valid;
                            }
                            else
                            {
                                Result.ErrorCode = SPMetadataErrorCode.NotFound;
                                Result.Status = SPMetadataStatus.Invalid;
                                Result.Message = FormatMessage(Resources.SPMExternalDataNotFound);
                            }
                        }
                        catch (Exception)
                        {
                            Result.ErrorCode = SPMetadataErrorCode.NotFound;
                            Result.Status = SPMetadataStatus.Invalid;
                            Result.Message = FormatMessage(Resources.SPMExternalDataNotFound);
                        }
                    });
            }

            /// <summary>
            /// Needs two server round trips. The first loads the entity's identifiers and LOB
            /// system instances, and the second loads the item found by RawValue. A failure inside
            /// the context is logged under the find-entity message, and a failure creating the
            /// context under the create-context message. Either way instance is null and false is
            /// returned.
            /// </summary>
            private bool TryFindEntityInstance(out string identifier, out EntityInstance instance)
            {
                bool found = false;
                identifier = string.Empty;
                instance = null;

                try
                {
                    // The context targets the parent web of the cached list and is disposed when
                    // the lookup ends, whether or not it succeeds.
                    using (ClientContext context = Interpreter.context.CreateClientContext(Interpreter.listCache.ParentWeb.Url))
                    {
                        try
                        {
                            Entity entity = context.Web.GetEntity(Field.LobEntityNamespace, Field.LobEntityName);
                            EntityIdentifierCollection identifiers = entity.GetIdentifiers();
                            LobSystemInstanceCollection lobSystemInstances = entity.GetLobSystem().GetLobSystemInstances();
                            context.Load(identifiers);
                            context.Load(lobSystemInstances);
                            // ExecuteQuery must run before the collection is indexed, because the
                            // loaded collections are empty until the query returns.
                            context.ExecuteQuery();

                            // The first LOB system instance is always used. An empty collection
                            // throws here, and the inner catch turns that into a not-found result.
                            LobSystemInstance lobSystemInstance = lobSystemInstances[0];
                            // RawValue is passed straight in as the BDC identifier, and the found
                            // instance is loaded by a second ExecuteQuery before its field values
                            // are read.
                            instance = entity.FindSpecificDefaultByBdcId(RawValue, lobSystemInstance);
                            context.Load(instance);
                            context.ExecuteQuery();

                            identifier = RawValue;
                            found = true;
                        }
                        catch (Exception exception)
                        {
                            instance = null;
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SPMExternalDataRenderer, Resources.SPMExternalDataFindEntity, exception.Message);
                        }
                    }
                }
                catch (Exception exception)
                {
                    instance = null;
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.SPMExternalDataRendererContext, Resources.SPMExternalDataCreateContext, exception.Message);
                }

                return found;
            }

            /// <summary>
            /// Writes the primary display value into slot 0 and the identifier into slot 1, then
            /// appends one property and one SPField for each secondary field in
            /// Field.SecondaryFields order.
            /// </summary>
            private void RenderEntityInstance(string identifier, EntityInstance instance)
            {
                List<SPFieldCache> secondaryFields = Field.SecondaryFields;
                // Keys are matched with a case-sensitive ordinal comparison. If the key is
                // missing, FirstOrDefault returns a default pair whose Value is null, so the block
                // below is skipped.
                KeyValuePair<string, object> primaryValue = instance.FieldValues.Where(i => string.Equals(i.Key, Field.BdcField)).FirstOrDefault();

                // Without a primary value, slots 0 and 1 keep their previous contents, and the
                // secondary fields are still appended.
                if (primaryValue.Value != null)
                {
                    Result.Properties[0].Value = primaryValue.Value.ToString();
                    Result.Fields[0].Value = primaryValue.Value.ToString();

                    // Slot 1 holds the BDC identifier rather than a display value, so it can be
                    // written back as the item's key.
                    Result.Properties[1].Value = identifier;
                    Result.Fields[1].Value = identifier;

                    Result.ErrorCode = SPMetadataErrorCode.NoError;
                    Result.Status = SPMetadataStatus.Valid;
                }

                foreach (SPFieldCache secondaryField in secondaryFields)
                {
                    try
                    {
                        // Only the part after the first colon of the decoded internal name is used
                        // as the BDC key. For example, a decoded "Customer: Name" becomes "Name",
                        // and a name without a colon is used whole after trimming.
                        string[] nameParts = XmlConvert.DecodeName(secondaryField.InternalName).Split(new char[] { ':' });
                        string encodedFieldInternalName = string.Empty;
                        if (nameParts.Length > 1)
                            encodedFieldInternalName = nameParts[1].Trim();
                        else
                            encodedFieldInternalName = nameParts.FirstOrDefault().Trim();

                        // A key that is not found gives a null value, which is stored below as an
                        // empty string, so every secondary field still gets an entry.
                        KeyValuePair<string, object> fieldValue = instance.FieldValues.Where(i => string.Equals(i.Key, encodedFieldInternalName)).FirstOrDefault();

                        // The property name is the decoded internal name, while the SPField keeps
                        // the encoded internal name.
                        Result.Properties.Add(new DictionaryEntry
                        {
                            Name = XmlConvert.DecodeName(secondaryField.InternalName),
                            Access = SPDictionaryEntryAccess.ReadWrite,
                            Value = fieldValue.Value == null ? string.Empty : fieldValue.Value.ToString()
                        });
                        Result.Fields.Add(new SPField
                        {
                            Name = secondaryField.InternalName,
                            FieldId = secondaryField.ID,
                            Value = fieldValue.Value == null ? string.Empty : fieldValue.Value.ToString()
                        });
                    }
                    catch (Exception exception)
                    {
                        // A failing secondary field is logged with the identifier and the field's
                        // display name, and the loop goes on with the next field, so the others
                        // are still added.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMISPContentTypeRendererGetKeyResult, Resources.SPMExternalDataSecondaryField,
                            identifier, secondaryField.DisplayName, exception.Message);
                    }
                }
            }
            #endregion
        }
        /// <summary>
        /// SPMetadataRenderer implements the rendering of the Managed Metadata fields.
        /// 
        /// A SharePoint field Renderer, once initialized, has the ability to translate the non-human readable text in the field into
        /// the human readable text, i.e. the term label and the label|GUID pipe-separated string which can be used to write the value.
        /// </summary>
        private abstract class SPMetadataRenderer : InterpreterBase
        {
            #region Class Implementation
            /// <summary>
            /// Created once per renderer in the constructor and used for every term lookup and term
            /// creation by the subclasses.
            /// </summary>
            protected internal readonly TaxonomyService taxonomyService;
            /// <summary>
            /// Sets up the same two-slot layout as the external data renderer. Slot 0 receives the
            /// term label, and slot 1 receives the label-and-GUID text used for writing.
            /// </summary>
            public SPMetadataRenderer(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
                Result.Properties.Add(new DictionaryEntry { Name = XmlConvert.DecodeName(field.RelatedFieldCache.PropertyName), Access = SPDictionaryEntryAccess.ReadWrite });
                Result.Fields.Add(new SPField { Name = field.RelatedFieldCache.InternalName, FieldId = field.RelatedFieldCache.ID });
                Result.Properties[1].Type = SPDictionaryEntryValueType.LongText;

                taxonomyService = new TaxonomyService(interpreter.context, field);
            }
            /// <summary>
            /// Returns a term for a value that is not yet in the term set by creating its missing
            /// tail. It returns null with an empty error when fill-in is not allowed, and null with
            /// error set on any rejection or failure.
            /// </summary>
            protected Term RenderFromUnauthoredFillInChoiceField(string value, out string error)
            {
                Term term = null;
                error = string.Empty;

                if (shouldFillUnauthoredFillInChoice)
                {
                    // The value is split on the term-set path separator with empty segments
                    // dropped, so leading, trailing or doubled separators give no empty term
                    // names.
                    string[] terms = value.Split(new string[] { Resources.SPTermSetPath }, StringSplitOptions.RemoveEmptyEntries);
                    string fillThisString = string.Empty, pathUptoThis = string.Empty;
                    bool stats = true, hasInvalidChars = false;

                    // Holds the GUID of the deepest existing ancestor found so far. It stays
                    // Guid.Empty when even the first segment is missing, and that becomes the
                    // parent passed to TryAddTerm.
                    string lastValidTermId = Guid.Empty.ToString();

                    // follow the name reference from ; and | and <> etc characters as invalid
                    // http://office.microsoft.com/en-us/sharepoint-server-help/how-to-add-terms-and-term-sets-AND-HA010133063.aspx
                    if (Field.IsEnterpriseKeyword && value.IndexOf(Resources.SPTermSetPath) > -1)
                    {
                        // An enterprise keyword value that contains a path separator is rejected
                        // before any lookup, because keywords are not built from paths.
                        error = FormatMessage(Resources.UnauthorizedKeywordException, value);
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderKeywordStuckUp,
                            string.Format(Resources.SPMRenderRenderKeywordStuckUpKeyword, value),
                            Field.DisplayName, Field.TermSetId, Field.TermStoreId);

                        return null;
                    }

                    try
                    {
                        // Any double quote, semicolon, angle bracket or pipe in any segment
                        // rejects the whole value before the term store is touched.
                        foreach (var v in terms)
                        {
                            if (v.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                            {
                                hasInvalidChars = true;
                                stats = false;
                                break;
                            }
                        }
                    }
                    catch (Exception exc)
                    {
                        stats = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderKeywordStuckUp,
                            Resources.SPMRenderRenderKeywordStuckUpExceptionValue, exc.Message);
                    }

                    if (hasInvalidChars)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderKeywordStuckUp,
                            string.Format(Resources.SPMRenderRenderSingleFillValueInvalid, value));
                        error = FormatMessage(Resources.SPMRenderRenderSingleFillValueInvalidException, value);
                        return null;
                    }

                    // Walks ever-longer prefixes of the path until the first one that does not
                    // exist. Example: for segments A, B, C where only A exists, i = 1 finds B
                    // missing, fillThisString becomes "B" separator "C", and lastValidTermId holds
                    // A's GUID.
                    for (int i = 0; i < terms.Length; i++)
                    {
                        try
                        {
                            if (!stats) break;

                            // The prefix always starts with the separator, so each lookup uses a
                            // rooted path.
                            pathUptoThis = Resources.SPTermSetPath + String.Join(Resources.SPTermSetPath, terms, 0, i + 1);

                            Term t = taxonomyService.GetTerm(pathUptoThis);

                            // Everything from the first missing segment onward is created as one
                            // string under the last found parent.
                            if (t == null)
                            {
                                fillThisString = String.Join(Resources.SPTermSetPath, terms, i, terms.Length - i);
                                break;
                            }
                            else
                            {
                                lastValidTermId = t.TermGuid;
                            }
                        }
                        catch (Exception exc)
                        {
                            stats = false;
                            error = Resources.TaxonomyParentSearchError;
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderKeywordStuckUp,
                                Resources.SPMRenderRenderTerm, exc.Message);
                        }
                    }

                    try
                    {
                        // If every segment already exists, fillThisString is empty and nothing is
                        // created, so term stays null. If TryAddTerm returns false, the whole
                        // value is looked up again instead.
                        if (stats &&
                            !string.IsNullOrEmpty(fillThisString) &&
                            !taxonomyService.TryAddTerm(new Guid(lastValidTermId), fillThisString, out term))
                            term = taxonomyService.GetTerm(value);
                    }
                    catch (Exception e)
                    {
                        error = e.Message;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderKeywordStuckUp, e.Message);
                    }
                }

                // A term is returned only when no error was recorded. Otherwise null is returned,
                // even if a term was obtained.
                if (string.IsNullOrWhiteSpace(error))
                    return term;

                return null;
            }
            /// <summary>
            /// UseSharePointDefault follows the field's own fill-in setting, AppendAlways always
            /// allows fill-in, and any other option forbids it.
            /// </summary>
            protected bool shouldFillUnauthoredFillInChoice
            {
                get
                {
                    FillInFieldAppendType canIfill = Interpreter.settings.MetadataFile.FillInFieldAppendOption;
                    if (canIfill == FillInFieldAppendType.UseSharePointDefault)
                    {
                        if (Field.FillInChoice)
                            return true;
                    }
                    else if (canIfill == FillInFieldAppendType.AppendAlways)
                        return true;

                    return false;
                }
            }
            /// <summary>
            /// Queries the term by value through the lookup list and builds a Term from the
            /// returned XML. The path's colons are changed back to pipes. Any failure is logged and
            /// returns null.
            /// </summary>
            protected async Task<Term> RetrieveLookupTerm(string value)
            {
                // Documentation: https://msdn.microsoft.com/en-us/library/office/jj860580.aspx
                try
                {
                    // lookupWebId is only passed to the trace output.
                    string lookupWebId = Field.LookupWebId;
                    // LookupList must parse as a GUID, or the constructor throws and the method
                    // returns null. "D" formatting gives the hyphenated form without braces.
                    string lookupList = new Guid(Field.LookupList).ToString("D");
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderMetadataLookupBegin, Resources.SPMIPCollectingData, lookupWebId, lookupList, value));

                    string expression = null;
                    // Four query templates are chosen by two tests: whether the field is an
                    // enterprise keyword and whether the value contains a path separator. Only the
                    // non-keyword templates include the term set ID.
                    if (Field.IsEnterpriseKeyword)
                    {
                        if (value.IndexOf(Resources.SPTermSetPath) >= 0)
                        {
                            // Path values have pipes turned into colons before the query is built,
                            // and keyword values are also URI-escaped.
                            var parameterValue = System.Uri.EscapeUriString(value.Replace('|', ':'));
                            expression = string.Format(Resources.SPTermByValueQueryForLabelPath,
                                Field.ParentList.Context.Site.ServerRelativeUrl.TrimEnd(new char[] { '/' }),
                                lookupList,
                                Field.TermStoreId.Quoted(),
                                parameterValue.Quoted());
                        }
                        else
                        {
                            var parameterValue = System.Uri.EscapeUriString(value);
                            expression = string.Format(Resources.SPTermByValueQuery,
                                Field.ParentList.Context.Site.ServerRelativeUrl.TrimEnd(new char[] { '/' }),
                                lookupList,
                                Field.TermStoreId.Quoted(),
                                parameterValue.Quoted());
                        }
                    }
                    else
                    {
                        if (value.IndexOf(Resources.SPTermSetPath) >= 0)
                        {
                            expression = string.Format(Resources.SharePointOnlineServerDestinationTermByPathConuration,
                                Field.ParentList.Context.Site.ServerRelativeUrl.TrimEnd(new char[] { '/' }),
                                lookupList,
                                Field.TermStoreId.Quoted(),
                                Field.TermSetId.Quoted(),
                                value.Replace('|', ':').Quoted());
                        }
                        else
                        {
                            expression = string.Format(Resources.SharePointOnlineServerDestinationTermConuration,
                                Field.ParentList.Context.Site.ServerRelativeUrl.TrimEnd(new char[] { '/' }),
                                lookupList,
                                Field.TermStoreId.Quoted(),
                                Field.TermSetId.Quoted(),
                                value.Quoted());
                        }
                    }

                    // ConfigureAwait(false) lets the rest of the method resume on any thread, so
                    // nothing below depends on the caller's context.
                    XPathDocument doc = await this.context.GetDocumentAsync(expression, true).ConfigureAwait(false);
                    XPathNavigator navigator = doc.CreateNavigator();

                    // A missing node yields an empty string, so a query that finds nothing gives a
                    // Term with empty ID, label and path rather than null.
                    string termId = navigator.SelectSingleNode(Resources.WSSXMLPath, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                    string termLabel = navigator.SelectSingleNode(Resources.WSSXMLTermLabel, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                    string termPath = navigator.SelectSingleNode(Resources.WSSXMLTermPath, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();

                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderMetadataLookupBegin,
                        Resources.SPMIPCollectedResult, lookupWebId, lookupList, value, termId, termLabel, termPath));

                    // Pipes in the returned path are restored so the path matches the pipe form
                    // used in the query.
                    return new Term(termLabel, termId, termPath.Replace(':', '|'));

                }
                catch (AggregateException ae)
                {
                    // Returning true marks every inner exception as handled after it is logged, so
                    // the method goes on to return null instead of rethrowing.
                    ae.Handle(e =>
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderMetadataLookupBegin, value, e.Message);
                        return true;
                    });
                }
                catch (Exception e)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.SPMRenderRender, Resources.SPMRenderRenderMetadataLookupBegin, value, e.Message);
                }
                return null;
            }
            /// <summary>
            /// Subclasses resolve raw values through this method, which can be overridden to change
            /// how a term is found.
            /// </summary>
            protected virtual Term GetTerm(string value)
            {
                return taxonomyService.GetTerm(value);
            }
            #endregion
        }
        /// <summary>
        /// This class defines that the MetadataField is indead of type "Managed Metdta". It needs to ensure that the metadata is correctly indetified
        /// by the MMD Xml and the actual SharePoint Field and resolve the metadata to another the complete Label;Guid pipe string or path.
        /// </summary>
        private sealed class SPMetadataTextSingleRenderer : SPMetadataRenderer
        {
            public SPMetadataTextSingleRenderer(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
            }

            /// <summary>
            /// Accepts one term. A value containing a semicolon after its first character is
            /// refused as multi-valued, whereas a semicolon at position 0 is not caught by this
            /// check.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(
                    () =>
                    {
                        if (RawValue.IndexOf(';') > 0)
                        {
                            Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                            Result.Status = SPMetadataStatus.Invalid;
                            Result.Message = string.Format(Resources.SPMInterpreterFailedMultiValueSingle, Field.DisplayName);
                            return;
                        }

                        string error = null;
                        // The term store lookup comes first. Creation is tried only when that
                        // lookup returns null and fill-in is allowed.
                        Term term = GetTerm(RawValue);

                        if (term == null && shouldFillUnauthoredFillInChoice)
                        {
                            term = RenderFromUnauthoredFillInChoiceField(RawValue, out error);
                        }

                        // A specific error from the fill-in attempt takes priority over the
                        // generic no-valid-term message.
                        if (term == null)
                        {
                            Result.ErrorCode = SPMetadataErrorCode.NotFound;
                            Result.Status = SPMetadataStatus.Invalid;
                            if (string.IsNullOrWhiteSpace(error))
                            {
                                Result.Message = FormatMessage(Resources.SPMConvertNoValidTermFound);
                                return;
                            }

                            Result.Message = error;
                            return;
                        }

                        // Slot 0 receives the bare label and slot 1 receives the label and GUID
                        // formatted by SPMRenderMetadataLabelValue.
                        string value = term.TermLabel;
                        string text = string.Format(Resources.SPMRenderMetadataLabelValue, term.TermLabel, term.TermGuid);

                        Result.Properties[0].Value = value;
                        Result.Fields[0].Value = value;

                        Result.Properties[1].Value = text;
                        Result.Fields[1].Value = text;

                        Result.ErrorCode = SPMetadataErrorCode.NoError;
                        Result.Status = SPMetadataStatus.Valid;
                    });
            }
        }
        /// <summary>
        /// This class defines a multi-value managed metadata 
        /// </summary>
        private class SPMetadataTextMultiRenderer : SPMetadataRenderer
        {
            public SPMetadataTextMultiRenderer(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
            }

            /// <summary>
            /// Resolves each semicolon-separated value on its own, so one unresolved value
            /// downgrades the result to Warning instead of failing it. Empty RawValue, or only
            /// semicolons, gives empty slots with NoError and Valid.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(
                    () =>
                    {
                        System.Text.StringBuilder sb = new System.Text.StringBuilder();
                        System.Text.StringBuilder pipeBuilder = new System.Text.StringBuilder();
                        List<string> fillTermements = new List<string>();
                        SPMetadataErrorCode errorCode = SPMetadataErrorCode.NoError;
                        SPMetadataStatus status = SPMetadataStatus.Valid;

                        // Empty entries are dropped, so "A;;B" is treated as the two values A and
                        // B.
                        foreach (string value in RawValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            string error = null;
                            Term term = GetTerm(value);

                            if (term == null && shouldFillUnauthoredFillInChoice)
                            {
                                term = RenderFromUnauthoredFillInChoiceField(value, out error);
                            }

                            if (term == null)
                            {
                                // The not-found state is kept in errorCode and status, which are
                                // written to Result after the loop. Unresolved values are also
                                // listed in the message.
                                errorCode = SPMetadataErrorCode.NotFound;
                                status = SPMetadataStatus.Warning;
                                fillTermements.Add(value);
                            }
                            else
                            {
                                // Each found term is appended through format templates, and
                                // unresolved values add nothing to either builder.
                                sb.AppendFormat(Resources.SPMRenderMetadataRawValue, term.TermLabel);
                                pipeBuilder.AppendFormat(Resources.SPMRenderMetadataPipeValue, term.TermLabel, term.TermGuid);
                            }
                        }

                        string fill = sb.ToString();
                        // Leading and trailing semicolons left by the pipe template are trimmed,
                        // and inner separators stay.
                        string pipe = pipeBuilder.ToString().Trim(new char[] { ';' });

                        Result.Properties[0].Value = fill;
                        Result.Fields[0].Value = fill;

                        Result.Properties[1].Value = pipe;
                        Result.Fields[1].Value = pipe;

                        // The slots are written even when some values were not found, so the
                        // output still holds the terms that did resolve.
                        Result.ErrorCode = errorCode;
                        Result.Status = status;

                        // The message lists the unresolved values. The fill-in success text is
                        // used when fill-in is allowed, and the not-found text otherwise.
                        if (fillTermements.Count > 0)
                        {
                            if (shouldFillUnauthoredFillInChoice)
                            {
                                Result.Message = FormatMessage(Resources.SPMRenderFillInChoiceSuccess, fillTermements);
                            }
                            else
                            {
                                Result.Message = FormatMessage(Resources.SPMRenderMetadataValueNotFound, fillTermements);
                            }
                        }
                    });
            }
        }
        /// <summary>
        /// This class renders multi-value managed metadata like the SPMetadataTextMultiRenderer class
        /// and additionally exposes the object ID property.
        /// </summary>
        private partial class SPMetadataTaxonomyRenderer : SPMetadataTextMultiRenderer
        {
            #region Class Implementation
            public SPMetadataTaxonomyRenderer(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                // Adds a property for the object ID with no matching SPField, so Properties gains
                // an entry that Fields does not.
                Result.Properties.Add(new DictionaryEntry { Name = XmlConvert.DecodeName(Resources.SPMetadataObjectIDPropertyName), Access = SPDictionaryEntryAccess.ReadWrite });
            }
            #endregion
        }
    }
}
