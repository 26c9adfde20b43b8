/*
 * Turns the text values of a lookup field into item IDs in the lookup list, and builds the lookup
 * string that is written back to the field. GetItemIDAsync runs one CAML query through the
 * interpreter's context for one value and returns -1 whenever the value can't be resolved.
 * InterpretAsync splits the raw value, resolves each part in order and binds every item it finds
 * through Interpreter.BindLookupItemAsync. It then writes the combined "id;#text" string, the
 * error code, the status and any missing-item message into Result.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.Utilities;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;


namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        private abstract partial class LookupFieldInterpreterBase : InterpreterBase
        {
            /// <summary>
            /// Returns the row ID read from the query response. It returns -1 when the lookup
            /// points to another web, and also when any exception is thrown, including a bad GUID,
            /// a failed query or a missing or non-integer row ID; every caller tests for -1.
            /// </summary>
            public async Task<int> GetItemIDAsync(string value)
            {
                try
                {
                    string _lookupWebId = Field.LookupWebId;
                    // Running LookupList through Guid puts it in the standard hyphenated form
                    // before it goes into the query; a value that isn't a GUID throws here and
                    // ends as -1.
                    string _lookupList = new Guid(Field.LookupList).ToString();
                    string _lookupField = Field.LookupField;

                    Core.Logging.LogService.Trace(() =>
                        Resources.UxResources.MsgPopulateFieldLookupValues.AddFormatInfo(
                            _lookupWebId, _lookupList,
                            _lookupField, value)
                    );

                    // Only lookups whose target web is the field's own parent web are queried; a
                    // cross-web lookup is logged and refused without a query.
                    if (!Field.ParentList.ParentWeb.ID.Equals(new Guid(_lookupWebId)))
                    {
                        Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                            Resources.UxResources.MsgSharePointMetadataInterpreter_UnableToValidateLookup,
                                            Resources.UxResources.MsgSharePointMetadataInterpreter_LookupValidationException,
                                            new[] { Interpreter.EntryFullName, string.Format(Resources.UxResources.MsgSharePointMetadataInterpreter_LookupFieldCrossSite
                                , _lookupField) });

                        return -1;
                    }


                    // The value is URI-escaped before it is quoted into the CAML text, so a value
                    // such as "A B" is sent as "A%20B".
                    var contentValue = Uri.EscapeUriString(value);
                    string camlQuery = string.Format(Resources.UxResources.CAMLGetVersionIDByLookupField,
                        Field.ParentList.ParentWeb.ServerRelativeUrl.TrimEnd('/'),
                        _lookupList, _lookupField, contentValue.Quoted());

                    var response = await this.context.GetDocumentAsync(camlQuery, true).ConfigureAwait(false);

                    var navigator = response.CreateNavigator();
                    // EnsureAvailability gets the "unable to get lookup" message for the case
                    // where the XPath finds no row; any exception from it or from ValueAsInt falls
                    // to the catch blocks below.
                    int itemID = navigator.SelectSingleNode(
                        Resources.UxResources.XPathRowID, SPOnlineClaimsContext.DefaultNamespaces)
                        .EnsureAvailability(Resources.UxResources.MsgUnableGetLookupByRowValue).ValueAsInt;

                    Core.Logging.LogService.Trace(() =>
                        Resources.UxResources.MsgRetriveFieldValue.AddFormatInfo(
                            _lookupWebId, _lookupList,
                            _lookupField, value, itemID));
                    return itemID;

                }
                catch (AggregateException exc)
                {
                    // The predicate returns true for every inner exception, so each one is logged
                    // with the value and marked handled, nothing is rethrown, and the method
                    // returns -1.
                    exc.Handle(e =>
                    {
                        Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                    Resources.UxResources.MsgSharePointMetadataInterpreter_UnableToValidateLookup,
                                    Resources.UxResources.MsgSharePointMetadataInterpreter_LookupValidationAggregateException,
                                    new[] { value, e.Message });
                        return true;
                    });
                }
                catch (Exception exc)
                {
                    Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                    Resources.UxResources.MsgSharePointMetadataInterpreter_UnableToValidateLookup,
                                    Resources.UxResources.MsgSharePointMetadataInterpreter_LookupValidationException,
                                    new[] { value, exc.Message });
                }
                // Reached only after one of the catch blocks has run.
                return -1;
            }
        }

        private sealed class LookupFieldInterpreter : LookupFieldInterpreterBase
        {
            protected async override Task InterpretAsync()
            {
                var builder = new StringBuilder();
                var builderError = new StringBuilder();

                // Values are resolved one after another, never in parallel, so each value costs up
                // to two queries in sequence.
                var arrayLookupValues = this.SplitValues();

                List<string> errorItems = new List<string>();

                SPMetadataErrorCode errorCode = SPMetadataErrorCode.NoError;
                SPMetadataStatus status = SPMetadataStatus.Valid;

                foreach (var item in arrayLookupValues)
                {
                    string lookupValue = item;
                    var id = await this.GetItemIDAsync(lookupValue).ConfigureAwait(false);

                    //Validate with trim manner.
                    if (id == -1)
                    {
                        // A second try with surrounding spaces removed, so " Contoso " can still
                        // match "Contoso"; the untrimmed text is what gets stored and reported.
                        id = await this.GetItemIDAsync(lookupValue.Trim()).ConfigureAwait(false);
                    }

                    //Case to verify the lookup item row id.
                    if (id == -1)
                    {
                        // One missing value makes the whole field a Warning, not Invalid, and the
                        // values that were found are still written and bound.
                        errorCode = SPMetadataErrorCode.NotFound;
                        status = SPMetadataStatus.Warning;

                        errorItems.Add(lookupValue);
                    }
                    else
                    {
                        // For items "A"=3 and "B"=7 the result is "3;#A;#7;#B", and builderError
                        // becomes "'3', '7'".
                        if (builder.Length == 0)
                        {
                            builder.AppendFormat("{0};#{1}", id, lookupValue);
                        }
                        else
                        {
                            builder.AppendFormat(";#{0};#{1}", id, lookupValue);
                        }

                        if (builderError.Length == 0)
                        {
                            builderError.AppendFormat("'{0}'", id);
                        }
                        else
                        {
                            builderError.AppendFormat(", '{0}'", id);
                        }

                        // Each item is bound in input order, right after its entry is appended.
                        await this.Interpreter.BindLookupItemAsync.Invoke(this.Field, id).ConfigureAwait(false);
                    }
                }

                this.Result.Properties[0].Value = builder.ToString();
                // Fields[0] gets the MsgNotFountItemInLookup text built from the list of IDs that
                // were found and the lookup list GUID.
                this.Result.Fields[0].Value = string.Format(Resources.UxResources.MsgNotFountItemInLookup, builderError, new Guid(this.Field.LookupList).ToString());
                this.Result.ErrorCode = errorCode;
                this.Result.Status = status;

                // Message is set only when at least one value failed; it names every failed value.
                if (errorItems.Count > 0)
                {
                    this.Result.Message = FormatMessage(Resources.UxResources.MsgSharePointMetadataInterpreter_MissingLookupItem
                        , errorItems);
                }
            }
            public LookupFieldInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                // Entry 0 holds the joined "id;#text" string, so its type is String.
                this.Result.Properties[0].Type =
                    Schemas.DeploymentManifest.SPDictionaryEntryValueType.String;
            }
        }
    }
}
