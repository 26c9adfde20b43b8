/*
 * Converts raw metadata text into SharePoint field values for choice, multi-choice, person,
 * multi-person, hyperlink, picture, HTML and lookup fields, as nested interpreter classes of
 * SPMetadataInterpreter. Each interpreter overrides InterpretAsync, reads RawValue and writes its
 * outcome into the shared Result: the values in Properties[0] and Fields[0], plus ErrorCode,
 * Status and Message. The two choice interpreters share a base that matches text against the
 * field's choices without regard to case, and that reads the settings to decide whether unmatched
 * text may be kept as a new choice. The person interpreters resolve names through the context's
 * user query and then await the owning interpreter's BindUserGroupAsync for each resolved user.
 * The single choice and single person interpreters reject input holding several values, while the
 * multi-value ones keep the values they can resolve and report Warning for the rest.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;

using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;

using SharePointClient = Microsoft.SharePoint.Client;
using Taxonomy = Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Core.Utilities;
using System.Xml.XPath;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {

        abstract partial class ChoiceInterpretTaskBase : InterpretLiteralChoiceBase
        {
            /// <summary>
            /// If choices holds several entries that differ only in case, FirstOrDefault returns
            /// the first of them in list order. Both choice interpreters call this before they
            /// consider appending a new choice.
            /// </summary>
            protected bool TryGetRelativeLanguageChoice(string raw, out string parsed)
            {
                // The match ignores case, but parsed takes the entry from choices, so the stored
                // value uses that entry's casing, not the user's. Returns false when nothing
                // matches.
                parsed = choices.FirstOrDefault(p => p.Equals(raw, StringComparison.InvariantCultureIgnoreCase));
                return parsed != null;
            }

            /// <summary>
            /// True when the metadata settings say AppendAlways, or when they say
            /// UseSharePointDefault and the field itself allows fill-in choices. Any other setting
            /// gives false, so unmatched text becomes an Invalid result in TextInterpreter and a
            /// not-found Warning in MultiChoiceInterpreter.
            /// </summary>
            protected bool AppendChoiceOption
            {
                get
                {
                    var option = this.Interpreter.settings.MetadataFile.FillInFieldAppendOption;

                    // For example, with UseSharePointDefault on a field whose FillInChoice is
                    // false, neither branch matches and the property returns false.
                    if (option == FillInFieldAppendType.UseSharePointDefault && this.Field.FillInChoice)
                    {
                        return true;
                    }
                    else if (option == FillInFieldAppendType.AppendAlways)
                    {
                        return true;
                    }

                    return false;
                }
            }
        }

        /// <summary>
        /// Interprets a single-choice field. It accepts exactly one value, either as a
        /// taxonomy-formatted value or as plain text.
        /// </summary>
        sealed class TextInterpreter : ChoiceInterpretTaskBase
        {
            public TextInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            { }

            /// <summary>
            /// Runs synchronously inside Task.Run. It sorts the input by shape, rejects it when
            /// more than one value is present, and hands a single value to ParseForChoiceField.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    string parsed = null;

                    if (IsTaxonomyField(RawValue))
                    {
                        // A taxonomy-formatted value must hold exactly one entry. Two or more
                        // entries set NotSupported and Invalid, and no lookup against the choices
                        // is made.
                        var rawValues = ParseTaxonomyFieldValue(RawValue);

                        if (rawValues.Length == 1)
                        {
                            // The entry is trimmed before matching, so surrounding spaces don't
                            // stop an exact choice match.
                            parsed = rawValues[0].Trim();
                            ParseForChoiceField(parsed);
                        }
                        else
                        {
                            Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                            Result.Status = SPMetadataStatus.Invalid;
                            Result.Message = string.Format(DockitStrings.TooManyValuesForChoiceField, Field.DisplayName);
                        }
                    }
                    else
                    {
                        // Plain text that holds a semicolon after its first character counts as
                        // several values. For example, "Red;Blue" has its semicolon at index 3, so
                        // the input is rejected before any choice lookup.
                        if (RawValue.IndexOf(';') > 0)
                        {
                            Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                            Result.Status = SPMetadataStatus.Invalid;
                            Result.Message = string.Format(DockitStrings.TooManySeparatedValuesForChoiceField, this.Field.DisplayName);
                        }
                        else
                        {
                            ParseForChoiceField(RawValue.Trim());
                        }
                    }
                });
            }

            /// <summary>
            /// Tests the cases in a fixed order: the multi-value separator first, then an existing
            /// choice, then the append setting, then the not-found error. The first case that
            /// applies sets Result and the method ends.
            /// </summary>
            private void ParseForChoiceField(string raw)
            {
                string parsed = null;

                // Text holding the multi-value separator is treated as an identifier form, which a
                // choice field can't use. The error goes both into Result and to the log writer.
                if (raw.IndexOf(DockitStrings.MultiValueSeparator, StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                    Result.Status = SPMetadataStatus.Invalid;
                    Result.Message = string.Format(DockitStrings.GuidIdIsNotSupportedForChoiceField, Field.DisplayName);
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitStrings.ChoiceInterpreterCategory, DockitStrings.GuidIdIsNotSupportedForChoiceFieldLog, DockitStrings.IdentifierCannotBeUsedForChoiceField, raw, Field.DisplayName);
                }
                else if (TryGetRelativeLanguageChoice(raw, out parsed))
                {
                    // The property and the field both receive the matched entry from choices, so
                    // the stored text carries that entry's casing.
                    Result.Properties[0].Value = parsed;
                    Result.Fields[0].Value = parsed;
                    Result.ErrorCode = SPMetadataErrorCode.NoError;
                    Result.Status = SPMetadataStatus.Valid;
                }
                else if (AppendChoiceOption)
                {
                    // With appending allowed, the caller's text is stored as given, already
                    // trimmed. It is also passed to the field cache as an unresolved literal, and
                    // the result is still Valid.
                    Result.Properties[0].Value = raw;
                    Result.Fields[0].Value = raw;
                    Result.ErrorCode = SPMetadataErrorCode.NoError;
                    Result.Status = SPMetadataStatus.Valid;
                    Field.TryAddUnresolvedChoiceLiteral(raw);
                }
                else
                {
                    Result.ErrorCode = SPMetadataErrorCode.NotFound;
                    Result.Status = SPMetadataStatus.Invalid;
                    Result.Message = FormatMessage(DockitStrings.IsNotValidForChoiceField);
                }
            }
        }

        /// <summary>
        /// Interprets a multi-choice field. It keeps every value that matches or may be appended,
        /// and turns the others into a Warning instead of failing the whole field.
        /// </summary>
        sealed class MultiChoiceInterpreter : ChoiceInterpretTaskBase
        {
            public MultiChoiceInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
            }

            /// <summary>
            /// Each value from SplitValues passes through the same ordered checks as a single
            /// choice. Status never becomes Invalid here, only Valid or Warning, so a field with
            /// some bad values still gets its good ones.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    var builder = new StringBuilder();

                    List<string> notFoundValues = new List<string>();

                    List<string> warnings = new List<string>();

                    // errorCode and status are overwritten by each failing value, so the last
                    // failure decides the code. For example, an identifier-form value followed by
                    // an unknown value first sets NotSupported and then ends with NotFound.
                    var errorCode = SPMetadataErrorCode.NoError;

                    var status = SPMetadataStatus.Valid;

                    var rawValues = SplitValues();

                    foreach (var rawValue in rawValues)
                    {
                        string parsed = null;

                        // The separator check runs on the untrimmed value, while the choice match
                        // and the appended literal use the trimmed text.
                        if (rawValue.IndexOf(DockitStrings.MultiValueSeparator, StringComparison.InvariantCultureIgnoreCase) >= 0)
                        {
                            errorCode = SPMetadataErrorCode.NotSupported;
                            status = SPMetadataStatus.Warning;
                            warnings.Add(rawValue);
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitStrings.MultiChoiceInterpreterCategory, DockitStrings.InvalidValueForMultiChoiceFieldLog, DockitStrings.IdentifierCannotBeUsedForChoiceField, rawValue, Field.DisplayName);
                        }
                        else if (TryGetRelativeLanguageChoice(rawValue.Trim(), out parsed))
                        {
                            builder.AppendFormat(DockitStrings.MultiValueItemFormat, parsed);
                        }
                        else if (AppendChoiceOption)
                        {
                            parsed = rawValue.Trim();
                            builder.AppendFormat(DockitStrings.MultiValueItemFormat, parsed);
                            Field.TryAddUnresolvedChoiceLiteral(parsed);
                        }
                        else
                        {
                            errorCode = SPMetadataErrorCode.NotFound;
                            status = SPMetadataStatus.Warning;
                            notFoundValues.Add(rawValue);
                        }
                    }

                    // The separator is put in front of the joined items. If no value resolved, the
                    // field still receives a value made of the separator alone.
                    var fieldValue = DockitStrings.MultiValueSeparator + builder.ToString();

                    Result.Properties[0].Value = fieldValue;
                    Result.Fields[0].Value = fieldValue;
                    Result.ErrorCode = errorCode;
                    Result.Status = status;

                    // The not-found message is set first. The identifier warning is then combined
                    // with it through CombineMessages, so both show up when both kinds of failure
                    // occurred.
                    if (notFoundValues.Count > 0)
                    {
                        Result.Message = FormatMessage(DockitStrings.CannotFindChoiceValuesInField, notFoundValues);
                    }

                    if (warnings.Count > 0)
                    {
                        Result.Message = CombineMessages(Result.Message, FormatMessage(DockitStrings.IdentifiersOrNamesNotSupported, warnings));
                    }
                });
            }

        }

        /// <summary>
        /// Interprets a single person field. The property type is Integer because the property
        /// receives the resolved user id.
        /// </summary>
        sealed class UserInterpreter : InterpreterBase
        {
            public UserInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.Integer;
            }

            /// <summary>
            /// Unlike the choice interpreters, this runs as a real async method, because resolving
            /// the user awaits group binding. The routing by input shape matches TextInterpreter,
            /// but the error messages are specific to person and user fields.
            /// </summary>
            protected async override Task InterpretAsync()
            {
                string rawValue = null;

                if (IsTaxonomyField(RawValue))
                {
                    var values = ParseTaxonomyFieldValue(RawValue);

                    if (values.Length == 1)
                    {
                        rawValue = values[0];

                        await ValidateUserId(rawValue).ConfigureAwait(false);
                    }
                    else
                    {
                        Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                        Result.Status = SPMetadataStatus.Invalid;
                        Result.Message = string.Format(DockitStrings.TooManyValuesForPersonField, Field.DisplayName);
                    }
                }
                else
                {
                    // The same semicolon rule as for text applies. A value with a semicolon after
                    // its first character is rejected as several users.
                    if (RawValue.IndexOf(';') > 0)
                    {
                        Result.ErrorCode = SPMetadataErrorCode.NotSupported;
                        Result.Status = SPMetadataStatus.Invalid;
                        Result.Message = string.Format(DockitStrings.TooManyValuesForUserField, this.Field.DisplayName);
                    }
                    else
                    {
                        await ValidateUserId(RawValue).ConfigureAwait(false);
                    }
                }
            }

            /// <summary>
            /// QueryUserID is called synchronously. A null result and a NotFound status are handled
            /// the same way, as an Invalid result naming the value.
            /// </summary>
            async Task ValidateUserId(string value)
            {
                SPUserQueryResult queryResult = this.context.QueryUserID(value);

                if (queryResult == null || queryResult.Status == SPUserQueryResultStatus.NotFound)
                {
                    Result.ErrorCode = SPMetadataErrorCode.NotFound;
                    Result.Status = SPMetadataStatus.Invalid;
                    Result.Message = FormatMessage(DockitStrings.UserCannotBeResolved, value);
                }
                else
                {
                    // The property stores the bare user id, while the field stores the id
                    // formatted through UserFieldValueFormat.
                    Result.Properties[0].Value = queryResult.UserId.ToString();

                    Result.Fields[0].Value = string.Format(DockitStrings.UserFieldValueFormat, queryResult.UserId);

                    Result.ErrorCode = SPMetadataErrorCode.NoError;

                    Result.Status = SPMetadataStatus.Valid;

                    // Result is already filled and marked Valid before the binding is awaited. The
                    // delegate is read from the owning interpreter on each call.
                    var bindUserGroup = this.Interpreter.BindUserGroupAsync;

                    await bindUserGroup(queryResult).ConfigureAwait(false);
                }
            }
        }

        /// <summary>
        /// Interprets a multi-person field. The property type is String because the property
        /// receives a list of id and name entries, not a single id.
        /// </summary>
        sealed class MultiUserInterpreter : InterpreterBase
        {
            public MultiUserInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            /// <summary>
            /// Values are handled one after another. Each user is queried and then bound, and the
            /// binding is awaited before the next value is queried. Unresolved values are collected
            /// and turn the result into a Warning instead of Invalid.
            /// </summary>
            protected override async Task InterpretAsync()
            {
                var builder = new StringBuilder();

                var nameBuilder = new StringBuilder();

                List<string> notFoundValues = new List<string>();

                var errorCode = SPMetadataErrorCode.NoError;

                var status = SPMetadataStatus.Valid;

                var rawValues = SplitValues();

                foreach (var rawValue in rawValues)
                {
                    SPUserQueryResult queryResult = this.context.QueryUserID(rawValue);

                    if (queryResult == null || queryResult.Status == SPUserQueryResultStatus.NotFound)
                    {
                        errorCode = SPMetadataErrorCode.NotFound;
                        status = SPMetadataStatus.Warning;
                        notFoundValues.Add(rawValue);
                        continue;
                    }

                    // A failed lookup skips to the next value through continue, so builder.Length
                    // is still zero at the first resolved user. That user gets the first-item
                    // format even when earlier values failed.
                    if (builder.Length == 0)
                    {
                        builder.AppendFormat(DockitStrings.UserIdNameFormat, queryResult.UserId, queryResult.Name);
                    }
                    else
                    {
                        builder.AppendFormat(DockitStrings.NextUserIdNameFormat, queryResult.UserId, queryResult.Name);
                    }

                    // nameBuilder collects only user ids, using the same first-item and next-item
                    // pattern as builder. Its content is wrapped by MultiUserFieldValueFormat
                    // below.
                    if (nameBuilder.Length == 0)
                    {
                        nameBuilder.AppendFormat(DockitStrings.MultiValueItemFormat, queryResult.UserId);
                    }
                    else
                    {
                        nameBuilder.AppendFormat(DockitStrings.MultiValueNextItemFormat, queryResult.UserId);
                    }

                    var bindUserGroup = this.Interpreter.BindUserGroupAsync;

                    await bindUserGroup(queryResult).ConfigureAwait(false);
                }

                // When no user resolves, the property becomes an empty string and the field
                // becomes MultiUserFieldValueFormat around an empty list.
                Result.Properties[0].Value = builder.ToString();

                Result.Fields[0].Value = string.Format(DockitStrings.MultiUserFieldValueFormat, nameBuilder.ToString());

                Result.ErrorCode = errorCode;

                Result.Status = status;

                if (notFoundValues.Count > 0)
                {
                    Result.Message = FormatMessage(DockitStrings.MultiUserValuesNotFound, notFoundValues);
                }


            }
        }

        /// <summary>
        /// Validates URL-like values. This class is not sealed because the picture and HTML
        /// interpreters reuse its validation and only change how a valid value is formatted.
        /// </summary>
        class HyperLinkInterpreter : InterpreterBase
        {
            public HyperLinkInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            /// <summary>
            /// Sets only ErrorCode and Message, never Status, and leaves the stored values to the
            /// caller. A value passes only if it starts with one of the listed schemes, compared
            /// without regard to case, and the Uri constructor accepts it.
            /// </summary>
            protected void InterpretHyperLinkAndPicture()
            {
                try
                {
                    if (RawValue.StartsWith(DockitStrings.HttpScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.HttpsScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.FtpScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.FileScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.NewsScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.NntpScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.TelnetScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.GopherScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.MailtoScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.MvidScheme, StringComparison.InvariantCultureIgnoreCase)
                        || RawValue.StartsWith(DockitStrings.CidScheme, StringComparison.InvariantCultureIgnoreCase)
                        )
                    {
                        // The Uri object is discarded. It is built only so that a malformed value
                        // throws, and the throw lands in the catch below as InvalidURL.
                        new Uri(this.RawValue);

                        Result.ErrorCode = SPMetadataErrorCode.NoError;
                    }
                    else
                    {
                        Result.ErrorCode = SPMetadataErrorCode.InvalidURL;

                        Result.Message = FormatMessage(DockitStrings.SchemeRequired);
                    }
                }
                catch (Exception exception)
                {
                    Result.ErrorCode = SPMetadataErrorCode.InvalidURL;

                    Result.Message = FormatMessage(exception.Message);

                    LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitStrings.DocumentRelatedUriCategory, DockitStrings.UriCannotBeTransformed, this.RawValue ?? DockitStrings.NullText, exception.Message);
                }
            }

            /// <summary>
            /// Stores the untrimmed raw text when it is valid. Any failure from the validation
            /// step, whether a missing scheme or a malformed URI, is reported as NotConvertible and
            /// Invalid.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    InterpretHyperLinkAndPicture();

                    if (Result.ErrorCode == SPMetadataErrorCode.NoError)
                    {
                        Result.Properties[0].Value = RawValue;

                        Result.Fields[0].Value = RawValue;

                        Result.Status = SPMetadataStatus.Valid;
                    }
                    else
                    {
                        // The InvalidURL code from validation is replaced here, but the Message it
                        // set is kept. For example, text without a scheme ends as NotConvertible
                        // with the scheme-required message.
                        Result.ErrorCode = SPMetadataErrorCode.NotConvertible;

                        Result.Status = SPMetadataStatus.Invalid;
                    }
                });
            }
        }

        /// <summary>
        /// Applies the hyperlink validation, then wraps the trimmed and quoted URL in
        /// PictureValueFormat before storing it. Validation runs on the untrimmed text.
        /// </summary>
        sealed class PictureInterpreter : HyperLinkInterpreter
        {
            public PictureInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    InterpretHyperLinkAndPicture();

                    if (Result.ErrorCode == SPMetadataErrorCode.NoError)
                    {
                        // The same formatted string goes into both the property and the field.
                        var value = string.Format(DockitStrings.PictureValueFormat, RawValue.Trim().Quoted());

                        Result.Properties[0].Value = value;

                        Result.Fields[0].Value = value;

                        Result.ErrorCode = SPMetadataErrorCode.NoError;

                        Result.Status = SPMetadataStatus.Valid;
                    }
                    else
                    {
                        Result.ErrorCode = SPMetadataErrorCode.NotConvertible;

                        Result.Status = SPMetadataStatus.Invalid;
                    }
                });
            }

        }

        /// <summary>
        /// Applies the same validation as the other URL interpreters, then stores the trimmed and
        /// quoted URL wrapped in HtmlValueFormat.
        /// </summary>
        sealed class HTMLInterpreter : HyperLinkInterpreter
        {
            public HTMLInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    InterpretHyperLinkAndPicture();

                    if (Result.ErrorCode == SPMetadataErrorCode.NoError)
                    {
                        var value = string.Format(DockitStrings.HtmlValueFormat, RawValue.Trim().Quoted());

                        Result.Properties[0].Value = value;

                        Result.Fields[0].Value = value;

                        Result.ErrorCode = SPMetadataErrorCode.NoError;

                        Result.Status = SPMetadataStatus.Valid;
                    }
                    else
                    {
                        Result.ErrorCode = SPMetadataErrorCode.NotConvertible;

                        Result.Status = SPMetadataStatus.Invalid;
                    }
                });
            }

        }

        partial class LookupInterpreter : InterpreterBase
        {
            /// <summary>
            /// The property type is Integer, so the lookup property receives a numeric item id.
            /// </summary>
            public LookupInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                Result.Properties[0].Type = SPDictionaryEntryValueType.Integer;
            }

            protected override Task InterpretAsync()
            {
                // Runs the lookup resolution on a thread-pool thread, in the same way as the other
                // Task.Run interpreters.
                return Task.Run(() => InterpretLookupAsync());
            }
        }
    }
}
