/*
 * Turns one raw metadata value per field into a typed property value and a SharePoint field value,
 * through nested interpreters that each handle one kind of field: content type terms, multi-valued
 * text, parent document sets, single and multiple users, approval status and dates. Each
 * interpreter inherits from InterpreterBase, reads RawValue and fills the shared Result.
 * Result.Properties[0] holds the display or typed value, Result.Fields[0] the value written to
 * SharePoint, and ErrorCode, Status and Message report the outcome. The User, multi-user and
 * document set interpreters also call back into the owning SPMetadataInterpreter, to bind users to
 * groups or to record the resolved document set.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using User = Microsoft.SharePoint.Client.User;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        #region Content Type

        private sealed partial class ContentTypeSetter : SPMetadataTaxonomyRenderer
        {
            /// <summary>
            /// Tries the term set bound to the field first. When that finds nothing, it searches
            /// every other term set the context knows, stopping at the first set that yields a
            /// term.
            /// </summary>
            protected override Term GetTerm(String value)
            {
                var result = base.GetTerm(value);

                if (result == null)
                {
                    // A null collection means no other sets are known, so the lookup ends with no
                    // term rather than throwing.
                    var termSets = context.AllTermSets;

                    if (termSets == null)
                        return null;

                    foreach (var termSet in termSets)
                    {
                        // The try is inside the loop, so a failure in one set, such as
                        // Field.TermSetId not parsing as a Guid or the service lookup throwing, is
                        // logged and the search goes on with the next set.
                        try
                        {
                            // Skips the field's own term set, because base.GetTerm has already
                            // searched it.
                            if (termSet.Id.Equals(new Guid(Field.TermSetId)))
                                continue;

                            result = GetTermFromOtherSet(termSet, value);

                            if (result != null)
                                break;
                        }
                        catch(Exception ex) 
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ExceptionCode.FieldTermUnknownError
                                , nameof(SPMetadataInterpreter), ex.Message);
                        }
                    }
                }

                return result;
            }

            /// <summary>
            /// Runs the base interpretation, then derives the third property from the first one.
            /// For example, a first value of "Doc|abc;" becomes "Doc_abc": pipes turn into
            /// underscores and leading or trailing semicolons are trimmed. This indexes
            /// Properties[2], so the base result must already hold at least three properties.
            /// </summary>
            protected override Task InterpretAsync()
            {
                // ContinueWith runs after the base task finishes, so Properties[0] has its final
                // value when it is read here.
                return base.InterpretAsync().ContinueWith((t) =>
                {
                    Result.Properties[2].Value = Result.Properties[0].Value.Replace("|", "_").Trim(';');
                });
            }

            /// <summary>
            /// Builds a TaxonomyService scoped to the given set's term store and id, using the
            /// field's parent web. The ids are passed in the "D" Guid format, which is hyphenated
            /// with no braces.
            /// </summary>
            private Term GetTermFromOtherSet(TermSet termSet, String value)
            {
                var service = new TaxonomyService(context, Field.ParentList.ParentWeb, termSet.TermStoreId.ToString("D"), termSet.Id.ToString("D"));
                return service.GetTerm(value);
            }
        }

        #endregion

        #region Generic Types

        /// <summary>
        /// Handles a multi-valued plain text field. It keeps the semicolon-separated parts that
        /// carry no reserved characters and joins them with the hidden-field delimiter.
        /// </summary>
        private sealed class NoteMetadataInterpretor : InterpreterBase
        {
            public NoteMetadataInterpretor(SPFieldCache f, SPMetadataInterpreter i)
                : base(f, i)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.LongText;
                Result.Properties[0].Name = XmlConvert.DecodeName(DKConstants.SPMetadataFieldName.Description);
                // Starts with an empty field list, so this interpreter produces only the
                // description property and no SharePoint field value.
                Result.Fields = new List<SPField>();
            }

            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    var values = new List<String>();
                    var invalids = new List<String>();
                    // These characters cannot appear in a stored part: the semicolon is the input
                    // separator and the others clash with the stored encoding.
                    var invalidChars = new char[] { '\"', ';', '<', '>', '|', '\t' };
                    var outcast = SPMetadataErrorCode.NoError;
                    var status = SPMetadataStatus.Valid;

                    // Empty parts are dropped, so "a;;b" yields two parts. For "a;b|c;d" the kept
                    // parts are a and d, while b|c goes to the invalid list and the status drops
                    // to Warning.
                    foreach (var item in RawValue.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        if (item.IndexOfAny(invalidChars) > -1)
                        {
                            outcast = SPMetadataErrorCode.NotSupported;
                            status = SPMetadataStatus.Warning;
                            invalids.Add(item);
                            continue;
                        }

                        values.Add(item);
                    }

                    // Valid parts are always stored, even when some were rejected. If every part
                    // is rejected, the value becomes an empty string.
                    Result.Properties[0].Value = String.Join(DKConstants.MetadataMapping.HiddenFieldDelimiter, values);
                    Result.ErrorCode = outcast;
                    Result.Status = status;

                    if (invalids.Count > 0)
                        Result.Message = FormatMessage("Invalid characters {0} identified for multiple valued string field. Remove invalid characters.", invalids);
                });
            }
        }

        #endregion

        #region Special Purpose Types

        /// <summary>
        /// Resolves the ParentDocumentSet value, a content type name, against the list's cached
        /// content types. Whether that content type is accepted depends on whether the item is a
        /// file or a folder.
        /// </summary>
        private sealed class DocumentSetMetadataInterpretor : InterpreterBase
        {
            public DocumentSetMetadataInterpretor(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            protected override async Task InterpretAsync()
            {
                // The name match ignores case, and the first matching content type wins.
                var ds = Interpreter.listCache.CachedContentTypes.FirstOrDefault(c => String.Equals(c.Name, RawValue, StringComparison.InvariantCultureIgnoreCase));

                // On failure, Properties[0] and Fields[0] keep their earlier values. Only the
                // error code, status and message change.
                if (ds == null)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorCode.InternalAssetsResolvingTermsSetDataError, nameof(SPMetadataInterpreter),
                        Interpreter.EntryFullName, Field.DisplayName,
                        String.Format("Unable to find Content Type '{0}' for Field 'ParentDocumentSet'.", RawValue));
                    Result.ErrorCode = SPMetadataErrorCode.NotFound;
                    Result.Status = SPMetadataStatus.Invalid;
                    Result.Message = string.Format("Content Type '{0}' not found. Please make sure that you have handled this condition.", RawValue);
                    return;
                }

                switch (Interpreter.itemType)
                {
                    // A file cannot take a document set content type. Any other content type is
                    // accepted as is.
                    case SPItemType.File:
                        if (ds.ID.StartsWith(DKConstants.ContentType.DocumentSet, StringComparison.InvariantCultureIgnoreCase))
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorCode.InternalAssetsResolvingTermsSetDataError, nameof(SPMetadataInterpreter),
                                Interpreter.EntryFullName, Field.DisplayName,
                                String.Format("Content type '{0}' with ID '{1}' is Document Set and proposed on a standard document. Ignoring the ParentDocumentSet field.", ds.Name, ds.ID));

                            Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                            Result.Status = SPMetadataStatus.Invalid;
                            Result.Message = String.Format("Content type '{0}' is Document Set which is proposed on a standard document.", ds.Name);
                            return;
                        }

                        Result.Properties[0].Value = ds.ID;
                        Result.Fields[0].Value = ds.ID;
                        Result.ErrorCode = SPMetadataErrorCode.NoError;
                        Result.Status = SPMetadataStatus.Valid;
                        break;
                    // A folder with a document set content type becomes a document set. It gets
                    // extra properties and a template field, and is recorded on the interpreter as
                    // ResolvedDocumentSet.
                    case SPItemType.Folder:
                        if (ds.ID.StartsWith(DKConstants.ContentType.DocumentSet, StringComparison.InvariantCultureIgnoreCase))
                        {
                            Result.Properties[0].Value = ds.ID;
                            Result.Fields[0].Value = ds.ID;
                            Result.ErrorCode = SPMetadataErrorCode.NoError;
                            Result.Status = SPMetadataStatus.Valid;
                            // The allowed content types are read only after the result is marked
                            // valid, so a failure here leaves it marked valid.
                            var allowedContentTypes = await ds.GetAllowedContentTypesAsync().ConfigureAwait(false);

                            // The allowed content types property is added only when there is at
                            // least one. The two welcome page properties are always added.
                            if (allowedContentTypes != null && allowedContentTypes.Count > 0)
                            {
                                var value = allowedContentTypes.Select(c => c.ID);
                                Result.Properties.Add(new DictionaryEntry
                                {
                                    Name = XmlConvert.DecodeName(DKConstants.SPMetadataFieldName.AllowedContentTypes),
                                    Access = SPDictionaryEntryAccess.ReadWrite,
                                    Value = String.Join(DKConstants.MetadataMapping.HiddenFieldDelimiter, value)
                                });
                            }

                            Result.Properties.Add(new DictionaryEntry
                            {
                                Name = XmlConvert.DecodeName(DKConstants.SPMetadataFieldName.WelcomePageUrl),
                                Access = SPDictionaryEntryAccess.ReadWrite,
                                Value = DKConstants.SPMetadataFieldValue.WelcomePageUrl
                            });

                            Result.Properties.Add(new DictionaryEntry
                            {
                                Name = XmlConvert.DecodeName(DKConstants.SPMetadataFieldName.WelcomePageModified),
                                Access = SPDictionaryEntryAccess.ReadWrite,
                                Value = DateTime.UtcNow.ToString(DKConstants.GeneralFormat.DateTime)
                            });

                            // The DocumentSetTemplate field is looked up by internal name,
                            // ignoring case. When the list has no such field, only the content
                            // type id is written.
                            var fieldUniqueIds = Interpreter.listCache.CachedFields.FirstOrDefault(c => String.Equals(c.InternalName, DKConstants.InternalName.DocumentSetTemplate, StringComparison.InvariantCultureIgnoreCase));

                            if (fieldUniqueIds != null)
                                Result.Fields.Add(new SPField
                                {
                                    Name = fieldUniqueIds.InternalName,
                                    Value = ds.ProgId,
                                    FieldId = fieldUniqueIds.ID,
                                });

                            Interpreter.ResolvedDocumentSet = ds;
                        }
                        else
                        {
                            // A folder whose content type is not a document set must derive from
                            // the standard document content type, matched by id prefix. Any other
                            // id is rejected.
                            if (!ds.ID.StartsWith(DKConstants.ContentType.StandardDocument, StringComparison.InvariantCultureIgnoreCase))
                            {

                                LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorCode.InternalAssetsResolvingTermsSetDataError, nameof(SPMetadataInterpreter),
                                Interpreter.EntryFullName, Field.DisplayName,
                                String.Format("Content type '{0}' with ID '{1}' is not a Document Set or not a document. Ignoring the ParentDocumentSet field.", ds.Name, ds.ID));
                                Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                                Result.Status = SPMetadataStatus.Invalid;
                                Result.Message = $"Content type '{ds.Name}' is proposed. Change the content type again as required.";
                            }
                            else
                            {
                                Result.Properties[0].Value = ds.ID;
                                Result.Fields[0].Value = ds.ID;
                                Result.ErrorCode = SPMetadataErrorCode.NoError;
                                Result.Status = SPMetadataStatus.Valid;
                            }
                        }

                        break;
                    // Any other item type is rejected, whatever content type matched.
                    default:
                        Result.ErrorCode = SPMetadataErrorCode.Unknown;
                        Result.Status = SPMetadataStatus.Invalid;
                        Result.Message = $"Content type '{ds.Name}' is not supported for metadata application for selected SharePoint version `.";
                        break;
                }
            }
        }

        /// <summary>
        /// Resolves one user or group name to a site user id. The typed property holds the plain
        /// id, and the field holds the lookup form "-1;#id".
        /// </summary>
        private sealed class UserMetadataInterpretor : InterpreterBase
        {
            public UserMetadataInterpretor(SPFieldCache f, SPMetadataInterpreter i)
                : base(f, i)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.Integer;
            }

#pragma warning disable RCS1046 // Asynchronous method name should end with 'Async'.
            protected override async Task InterpretAsync()
            {
                var queryResult = context.QueryUserID(RawValue);

                // A null query result is treated the same as NotFound.
                if (queryResult == null || queryResult.Status == SPUserQueryResultStatus.NotFound )
                {
                    Result.ErrorCode = SPMetadataErrorCode.NotFound;
                    Result.Status = SPMetadataStatus.Invalid;
                    Result.Message = FormatMessage("User '{0}' was not found. You will need to manually add this user in sharepoint.", RawValue);
                }
                else if (queryResult.Status == SPUserQueryResultStatus.Multiple && queryResult.UserId == -1)
                {
                    Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                    Result.Status = SPMetadataStatus.Warning;
                    Result.Message = FormatMessage("User or group '{0}' returned multiple entries matching. Please change to a more specific name fetch unique user id.", RawValue);
                }
                else
                {
                    Result.Properties[0].Value = queryResult.UserId.ToString();
                    // For an id of 12, the field value is "-1;#12".
                    Result.Fields[0].Value = String.Format("-1;#{0}", queryResult.UserId);
                    Result.ErrorCode = SPMetadataErrorCode.NoError;
                    Result.Status = SPMetadataStatus.Valid;

                    // The group binding runs only for a resolved user, and only after the result
                    // has been filled in.
                    await Interpreter.BindUserGroupAsync( queryResult ).ConfigureAwait( false );
                }
            }
#pragma warning restore RCS1046 // Asynchronous method name should end with 'Async'.
        }

        /// <summary>
        /// Resolves several users. Each is looked up separately, unresolved or ambiguous names are
        /// skipped, and the rest are combined into two encoded strings.
        /// </summary>
        private sealed class UserMultiMetadataInterpretor : InterpreterBase
        {
            public UserMultiMetadataInterpretor(SPFieldCache f, SPMetadataInterpreter i)
                : base(f, i)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

#pragma warning disable RCS1046 // Asynchronous method name should end with 'Async'.
            protected override async Task InterpretAsync()
            {
                var buffer = new StringBuilder();
                var buffer2 = new StringBuilder();
                var notFound = new List<String>();
                var ambiguous = new List<String>();
                var outcast = SPMetadataErrorCode.NoError;
                var status = SPMetadataStatus.Valid;

                // The users are handled one at a time, and each group binding is awaited before
                // the next lookup.
                foreach (var item in SplitValues())
                {
                    var queryResult = context.QueryUserID(item);

                    if (queryResult == null || queryResult.Status == SPUserQueryResultStatus.NotFound)
                    {
                        // ErrorCode ends up as the kind of the last skipped entry, while Status
                        // stays Warning once any entry has been skipped.
                        outcast = SPMetadataErrorCode.NotFound;
                        status = SPMetadataStatus.Warning;
                        notFound.Add(item);
                        continue;
                    }

                    if (queryResult.Status == SPUserQueryResultStatus.Multiple && queryResult.UserId == -1)
                    {
                        outcast = SPMetadataErrorCode.NotSupported;
                        status = SPMetadataStatus.Warning;
                        ambiguous.Add(item);
                        continue;
                    }

                    // The property uses "id;#name" pairs. For users 5 Ann and 7 Bob it becomes
                    // "5;#Ann;#7;#Bob".
                    if (buffer.Length == 0) // first
                        buffer.AppendFormat("{0};#{1}", queryResult.UserId, queryResult.Name);
                    else
                        buffer.AppendFormat(";#{0};#{1}", queryResult.UserId, queryResult.Name);

                    if (buffer2.Length == 0) // first
                        buffer2.AppendFormat("{0}", queryResult.UserId);
                    else
                        buffer2.AppendFormat(";#-1;#{0}", queryResult.UserId);

                    await Interpreter.BindUserGroupAsync(queryResult).ConfigureAwait(false);
                }

                Result.Properties[0].Value = buffer.ToString();
                Result.Fields[0].Value = String.Format("-1;#{0}", buffer2);
                Result.ErrorCode = outcast;
                Result.Status = status;

                if (notFound.Count > 0)
                    Result.Message = FormatMessage("User(s) {0} were not found. You will need to manually add these users in sharepoint.", notFound);

                // When both lists are non-empty, this message replaces the not-found message.
                if (ambiguous.Count > 0)
                    Result.Message = FormatMessage("User(s) or group(s) {0} returned multiple entries matching. Please change to more specific names to fetch unique user ids.", ambiguous);
            }
#pragma warning restore RCS1046 // Asynchronous method name should end with 'Async'.
        }

        /// <summary>
        /// Applies a content approval status. It accepts the value only when moderation is enabled
        /// on the destination list and the value names a known status.
        /// </summary>
        private sealed class ApproveRejectCommentSetter : InterpreterBase
        {
            public ApproveRejectCommentSetter(SPFieldCache f, SPMetadataInterpreter i)
                : base(f, i)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    // The moderation check comes first, so an invalid status on a list without
                    // approval is reported as unsupported, not as unknown.
                    if (!Interpreter.listCache.EnableModeration)
                    {
                        Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                        Result.Status = SPMetadataStatus.Invalid;
                        Result.Message = "Content approval is not enabled for the destination. Approval status cannot be applied.";
                        return;
                    }

                    if (IsUnknownStatus())
                    {
                        Result.ErrorCode = SPMetadataErrorCode.NotFound;
                        Result.Status = SPMetadataStatus.Invalid;
                        Result.Message = String.Format("Approval status '{0}' is not valid.", RawValue);
                        return;
                    }

                    // The raw value is stored with its original casing, because the status match
                    // ignores case.
                    Result.Properties[0].Value = RawValue;
                    Result.Fields[0].Value = RawValue;
                    Result.ErrorCode = SPMetadataErrorCode.NoError;
                    Result.Status = SPMetadataStatus.Valid;
                });
            }

            /// <summary>
            /// Returns false for any of the five known moderation statuses, compared without regard
            /// to case. Any other value, including an empty one, returns true.
            /// </summary>
            private bool IsUnknownStatus()
            {
                if (String.Equals(RawValue, DKConstants.ModerationStatus.Approved, StringComparison.InvariantCultureIgnoreCase))
                    return false;

                if (String.Equals(RawValue, DKConstants.ModerationStatus.Rejected, StringComparison.InvariantCultureIgnoreCase))
                    return false;

                if (String.Equals(RawValue, DKConstants.ModerationStatus.Pending, StringComparison.InvariantCultureIgnoreCase))
                    return false;

                if (String.Equals(RawValue, DKConstants.ModerationStatus.Draft, StringComparison.InvariantCultureIgnoreCase))
                    return false;

                if (String.Equals(RawValue, DKConstants.ModerationStatus.Scheduled, StringComparison.InvariantCultureIgnoreCase))
                    return false;

                return true;
            }
        }

        #endregion

        #region Unsupported and Constants Types

        private sealed partial class PlaceholderMetadataInterpretor : InterpreterBase
        {
            /// <summary>
            /// Only sets the first property's type to string.
            /// </summary>
            public PlaceholderMetadataInterpretor(SPFieldCache f, SPMetadataInterpreter i)
                : base(f, i)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }
        }

        #endregion

        #region Array Item Parser

        /// <summary>
        /// Parses a date string and stores it twice: as local time in the general display format
        /// for the property, and as UTC in the SharePoint format with the invariant culture for the
        /// field.
        /// </summary>
        private sealed class DateMetadataInterpretor : InterpreterBase
        {
            public DateMetadataInterpretor(SPFieldCache f, SPMetadataInterpreter i)
                : base(f, i)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Be aware.")]
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    try
                    {
                        DateTime result;
                        // Values before 1900-01-01 UTC are rejected even when they parse.
                        var minResult = new DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc);

                        if (TryParse(RawValue, out result) 
                            && result >= minResult)
                        {
                            // The parse yields a UTC value, so ToLocalTime converts it to the
                            // machine's time zone for display only.
                            Result.Properties[0].Value = result.ToLocalTime()
                                                               .ToString(DKConstants.GeneralFormat.DateTime);

                            Result.Fields[0].Value = result.ToString(DKConstants.SPFormat.DateTime, CultureInfo.InvariantCulture);

                            Result.ErrorCode = SPMetadataErrorCode.NoError;
                            Result.Status = SPMetadataStatus.Valid;
                        }
                        else
                        {
                            Result.Status = SPMetadataStatus.Invalid;
                            Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                            Result.Message = FormatMessage("Date conversion error. Date value is invalid.");
                        }
                    }
                    catch (Exception exc)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorCode.InternalAssetsDatetimeCultureIssue, nameof(SPMetadataInterpreter),
                            RawValue, exc.Message);
                        Result.Status = SPMetadataStatus.Invalid;
                        Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                        Result.Message = FormatMessage("Date conversion error. Date value is invalid.");
                    }
                });
            }

            /// <summary>
            /// Parses first with the culture whose LCID is the parent web's Language, then falls
            /// back to the current thread culture. Both attempts treat a value with no zone as UTC
            /// and return it in UTC. For example, on a web whose culture reads day first,
            /// "03/04/2020" is 3 April and the fallback is not tried.
            /// </summary>
            private Boolean TryParse(string v, out DateTime result)
            {
                var cult = new CultureInfo(int.Parse(Interpreter.listCache.ParentWeb.Language), false);
                // The first attempt reads RawValue and the second reads v. The only caller passes
                // RawValue, so both parse the same string.
                return DateTime.TryParse(RawValue, cult, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result)
                    || DateTime.TryParse(v, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result);
            }
        }

        #endregion
    }
}
