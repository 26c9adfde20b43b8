/*
 * Turns raw metadata text for one SharePoint field into an SPMetadataResult that holds a property
 * entry and a field value, plus a status, an error code and a message. The outer class keeps the
 * migration context: site, list cache, source item, settings and binding callbacks. For each
 * field, GetResultAsync asks InterpreterBase.GetLiteral to pick a nested interpreter by field
 * name, job type and field type. It then hands over the raw text and returns the result that
 * interpreter filled in. MergeResultAsync can afterwards re-parse a second date/time value and
 * write it over an earlier result.
 */
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        /// <summary>
        /// Client context shared by all nested interpreters through InterpreterBase.context.
        /// </summary>
        private readonly SPOnlineClaimsContext context;
        private Azure.CMPackageCloudStorageClient cloudStorage;
        /// <summary>
        /// List cache whose ParentWeb supplies the site time zone used when converting date/time
        /// values.
        /// </summary>
        private readonly SPListCache listCache;
        /// <summary>
        /// Concurrent map from a lookup field to a bag of integer ids; GetLookupReferrals hands out
        /// this same instance rather than a copy.
        /// </summary>
        private readonly ConcurrentDictionary<SPFieldCache, ConcurrentBag<int>> lookupReferrals;
        /// <summary>
        /// Set once by the constructor from the kind of source item: file, folder or, for the
        /// file-system constructor only, Unknown.
        /// </summary>
        private readonly SPItemType itemType;
        /// <summary>
        /// Set only by the file-system constructor; the cloud-storage constructor leaves it null.
        /// </summary>
        private readonly FileSystemInfo sourceItemInfo;
        private readonly ProjectSettings settings;
        /// <summary>
        /// Set only by the cloud-storage constructor; the file-system constructor leaves it at its
        /// default.
        /// </summary>
        private readonly Azure.CMPackageCloudStorageClient.SourceItemInfo azureSourceItem;

        /// <summary>
        /// Builds an interpreter for a local file-system item; a FileInfo gives File, a
        /// DirectoryInfo gives Folder, and any other FileSystemInfo gives Unknown.
        /// </summary>
        public SPMetadataInterpreter(SPOnlineClaimsContext context, SPListCache listCache, FileSystemInfo sourceItem, ProjectSettings settings, Func<SPUserQueryResult, Task<bool>> bindUserGroup, Func<SPFieldCache, int, Task<bool>> bindLookupItem)
        {
            this.context = context;
            this.listCache = listCache;
            this.sourceItemInfo = sourceItem;
            if (this.sourceItemInfo is FileInfo)
                this.itemType = SPItemType.File;
            else if (this.sourceItemInfo is DirectoryInfo)
                this.itemType = SPItemType.Folder;
            else
                this.itemType = SPItemType.Unknown;
            this.settings = settings;
            this.BindUserGroupAsync = bindUserGroup;
            this.BindLookupItemAsync = bindLookupItem;
            // Worked out once here, so a DateTimeFormat changed in settings later is not seen
            // unless this public property is set again.
            this.UseCustomDateTimeFormatSpecified = !string.IsNullOrWhiteSpace(this.settings.MetadataFile.DateTimeFormat);
            // Starts empty for every interpreter instance, so referrals are not shared between
            // source items.
            this.lookupReferrals = new ConcurrentDictionary<SPFieldCache, ConcurrentBag<int>>();
            this.ResolvedDocumentSet = null;
            this.TimeZoneMapping = new TimeZoneMappingSettings();
        }

        /// <summary>
        /// Builds an interpreter for an item in cloud storage; unlike the file-system constructor,
        /// the item type can only be Folder or File, decided by IsFolder.
        /// </summary>
        public SPMetadataInterpreter(SPOnlineClaimsContext context, SPListCache listCache, Azure.CMPackageCloudStorageClient.SourceItemInfo sourceItem, ProjectSettings settings, Func<SPUserQueryResult, Task<bool>> bindUserGroup, Func<SPFieldCache, int, Task<bool>> bindLookupItem, Azure.CMPackageCloudStorageClient storageClient)
        {
            this.context = context;
            this.listCache = listCache;
            this.azureSourceItem = sourceItem;
            this.cloudStorage = storageClient;
            if (this.azureSourceItem.IsFolder)
                this.itemType = SPItemType.Folder;
            else
                this.itemType = SPItemType.File;
            this.settings = settings;
            this.BindUserGroupAsync = bindUserGroup;
            this.BindLookupItemAsync = bindLookupItem;
            this.UseCustomDateTimeFormatSpecified = !string.IsNullOrWhiteSpace(this.settings.MetadataFile.DateTimeFormat);
            this.lookupReferrals = new ConcurrentDictionary<SPFieldCache, ConcurrentBag<int>>();
            this.ResolvedDocumentSet = null;
            this.TimeZoneMapping = new TimeZoneMappingSettings();
        }

        /// <summary>
        /// Fresh nested interpreter per call, so no state carries over from one field value to the
        /// next.
        /// </summary>
        public async Task<SPMetadataResult> GetResultAsync(SPFieldCache field, string metadata)
        {
            var interpreter = SPMetadataInterpreter.InterpreterBase.GetLiteral(this, field);

            await interpreter.InterpretAsync(metadata);

            // Result was pre-built by the InterpreterBase constructor and then filled in by
            // InterpretAsync.
            return interpreter.Result;
        }

        public ConcurrentDictionary<SPFieldCache, ConcurrentBag<int>> GetLookupReferrals()
        {
            return this.lookupReferrals;
        }

        /// <summary>
        /// Re-interprets a supporting value as a date/time and merges it into the original result,
        /// which is changed in place and returned.
        /// </summary>
        public async Task<SPMetadataResult> MergeResultAsync(SPFieldCache field, SPMetadataResult originalResult, SPMetadataResult supportiveResult)
        {
            // An original that is already Invalid, or a missing supporting result, leaves the
            // original untouched.
            if (originalResult.Status != SPMetadataStatus.Invalid && supportiveResult != null)
            {
                SPMetadataResult interpretedResult;
                // Merging only happens when FieldTypeKind equals 1; any other kind returns the
                // original as is.
                if (field.FieldTypeKind == 1)
                {
                    // Only the first field value of the supporting result is used, so it must hold
                    // at least one entry.
                    string literal = supportiveResult.Fields[0].Value;

                    // Built directly rather than through GetLiteral, so the date/time rules apply
                    // whatever the field's declared type.
                    var interpreter = new InterpretLiteralDateTime(field, this);
                    await interpreter.InterpretAsync(literal);
                    interpretedResult = interpreter.Result;

                    // On success only the two values are copied over; the original keeps its own
                    // status, error code and message.
                    if (interpretedResult.Status == SPMetadataStatus.Valid)
                    {
                        originalResult.Fields[0].Value = interpretedResult.Fields[0].Value;
                        originalResult.Properties[0].Value = interpretedResult.Properties[0].Value;
                        return originalResult;
                    }
                    else
                    {
                        // On failure the original's values and status stay as they were; only its
                        // message is replaced.
                        string addtionalmessage = interpretedResult.Message;
                        if (!string.IsNullOrWhiteSpace(addtionalmessage))
                        {
                            // Drops the leading sentence of the parse message. In "Bad value.
                            // Expected x" the first '.' is at index 9, so " Expected x" is kept.
                            int index = addtionalmessage.IndexOfAny(new char[] { '!', '.' });
                            // When the first '!' or '.' is the last character, as in "Bad value.",
                            // the index becomes -1 and the whole message is kept.
                            index = (index == addtionalmessage.Length - 1 ? -1 : index);
                            addtionalmessage = (index == -1 ? addtionalmessage : addtionalmessage.Substring(index + 1));
                        }

                        // The format message gets the active date/time format, which is empty when
                        // no custom format is set.
                        originalResult.Message = interpreter.CombineMessages(string.Format(UX.View.ata.ifb(), interpreter.DateTimeFormat), addtionalmessage);

                        return originalResult;
                    }
                }


            }
            return originalResult;
        }

        /// <summary>
        /// Public and settable, so callers can switch the custom-format parsing in
        /// InterpretLiteralDateTime on or off after construction.
        /// </summary>
        public bool UseCustomDateTimeFormatSpecified { get; set; }

        /// <summary>
        /// Set to null by both constructors; only this class can assign it.
        /// </summary>
        public SPContentTypeCache ResolvedDocumentSet { get; private set; }

        public TimeZoneMappingSettings TimeZoneMapping { get; set; }

        /// <summary>
        /// Callback stored from the constructor for binding a user or group query result.
        /// </summary>
        private Func<SPUserQueryResult, Task<bool>> BindUserGroupAsync { get; set; }

        /// <summary>
        /// Callback stored from the constructor for binding a lookup field to an integer id.
        /// </summary>
        private Func<SPFieldCache, int, Task<bool>> BindLookupItemAsync { get; set; }
    }


    public sealed partial class SPMetadataInterpreter
    {
        private abstract partial class InterpreterBase
        {
            //  Interpret the value
            protected abstract Task InterpretAsync();

            /// <summary>
            /// Builds a result with status None and exactly one property and one field entry; every
            /// subclass writes to index 0 of these lists.
            /// </summary>
            protected InterpreterBase(SPFieldCache field, SPMetadataInterpreter interpreter)
            {
                this.Field = field;
                this.Interpreter = interpreter;
                // The property name is XML-decoded, so an escaped name such as "My_x0020_Field"
                // becomes "My Field"; the field entry keeps the internal name and id.
                this.Result = new SPMetadataResult
                {
                    Status = SPMetadataStatus.None,
                    ErrorCode = SPMetadataErrorCode.NoError,
                    Message = string.Empty,
                    Properties = new List<DictionaryEntry>() { new DictionaryEntry() { Name = System.Xml.XmlConvert.DecodeName(field.PropertyName), Access = SPDictionaryEntryAccess.ReadWrite } },
                    Fields = new List<Schemas.DeploymentManifest.SPField>() { new Schemas.DeploymentManifest.SPField() { Name = field.InternalName, FieldId = field.ID } }
                };
            }

            /// <summary>
            /// The only way RawValue is set, so it must be called before the result is read.
            /// </summary>
            public Task InterpretAsync(string value)
            {
                this.RawValue = value;
                return this.InterpretAsync();
            }

            /// <summary>
            /// Checks run in a fixed order: the name test for ata.Д() comes before the job-type
            /// test, so that field is read as plain text even on on-premises jobs.
            /// </summary>
            public static InterpreterBase GetLiteral(SPMetadataInterpreter interpreter, SPFieldCache field)
            {
                if (string.Equals(field.InternalName, UX.View.ata.Д(), StringComparison.InvariantCultureIgnoreCase))
                    return new InterpretLiteralText(field, interpreter);
                // For SPOnPremises jobs every other field goes to SPMetadataLiteral, and the name
                // and type checks below are skipped.
                if (interpreter.settings.MigrationJobType == JobType.SPOnPremises)
                    return new SPMetadataLiteral(field, interpreter);
                else if (string.Equals(field.InternalName, UX.View.ata.hoa(), StringComparison.InvariantCultureIgnoreCase))
                    return new InterpretLiteralText(field, interpreter);
                else if (string.Equals(field.InternalName, UX.View.ata.lbr(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // The same field name uses a taxonomy renderer or a multi-value text renderer
                    // depending on UseEnterpriseKeywordsAutoPropagation.
                    if (interpreter.settings.UseEnterpriseKeywordsAutoPropagation)
                        return new SPMetadataTaxonomyRenderer(field, interpreter);
                    else
                        return new SPMetadataTextMultiRenderer(field, interpreter);
                }
                //  Literal resolver for data types
                else
                {
                    // Exact, case-sensitive comparison against each type literal; several type
                    // literals share one interpreter, and an unmatched type falls back to
                    // InterpretLiteralText.
                    string fieldType = field.FieldType;
                    if (fieldType == UX.View.ata.iys())
                        return new InterpretLiteralBoolean(field, interpreter);
                    else if (fieldType == UX.View.ata.huj())
                        return new InterpretLiteralText(field, interpreter);
                    else if (fieldType == UX.View.ata.iyw())
                        return new InterpretLiteralMultiLineText(field, interpreter);
                    else if (fieldType == UX.View.ata.iyx())
                        return new HyperLinkInterpreter(field, interpreter);
                    else if (fieldType == UX.View.ata.iyy())
                        return new PictureInterpreter(field, interpreter);
                    else if (fieldType == UX.View.ata.hmb())
                        return new InterpretLiteralMultiLineText(field, interpreter);
                    else if (fieldType == UX.View.ata.iyz() || fieldType == UX.View.ata.iza() || fieldType == UX.View.ata.izb())
                        return new InterpretLiteralAutoNumber(field, interpreter);
                    else if (fieldType == UX.View.ata.iwc())
                        return new InterpretLiteralRating(field, interpreter);
                    else if (fieldType == UX.View.ata.iyt() || fieldType == UX.View.ata.iyu() || fieldType == UX.View.ata.iyv())
                        return new InterpretLiteralDateTime(field, interpreter);
                    else if (fieldType == UX.View.ata.lbs() || fieldType == UX.View.ata.lbt())
                        return new InterpretLiteralAutoNumber(field, interpreter);
                    else if (fieldType == UX.View.ata.lbu())
                        return new InterpretLiteralAutoNumber(field, interpreter);
                    else if (fieldType == UX.View.ata.hxi())
                        return new InterpretLiteralRating(field, interpreter);
                    else if (fieldType == UX.View.ata.hxj())
                        return new InterpretLiteralBoolean(field, interpreter);
                    else if (fieldType == UX.View.ata.ivu())
                        return new SPMetadataTextSingleRenderer(field, interpreter);
                    else if (fieldType == UX.View.ata.ivv())
                        return new SPMetadataTextMultiRenderer(field, interpreter);
                    else if (fieldType == UX.View.ata.ivt())
                        return new SPMetadataTaxonomyRenderer(field, interpreter);
                    else if (fieldType == UX.View.ata.ivs())
                        return new SPMetadataTaxonomyRenderer(field, interpreter);
                    else if (fieldType == UX.View.ata.hum())
                        return new LookupInterpreter(field, interpreter);
                    else
                        return new InterpretLiteralText(field, interpreter);
                }
            }

            /// <summary>
            /// Subclasses may replace the whole result; outside code reads it after InterpretAsync
            /// completes.
            /// </summary>
            protected internal SPMetadataResult Result { get; protected set; }

            protected internal string RawValue { get; private set; }

            protected internal SPFieldCache Field { get; private set; }

            protected internal SPMetadataInterpreter Interpreter { get; private set; }

            #region Protected members

            /// <summary>
            /// Shortcut to the owning interpreter's client context.
            /// </summary>
            protected SPOnlineClaimsContext context { get { return this.Interpreter.context; } }

            /// <summary>
            /// Generate the error message based on literals
            /// </summary>
            /// <param name="message">base message</param>
            protected string FormatMessage(string message)
            {
                // Uses the current RawValue as the offending value; the overloads below take an
                // explicit value or a joined list instead.
                return string.Format(UX.View.ata.lbq(), Field.DisplayName, message, RawValue);
            }

            /// <summary>
            /// Generate the error message based on literals
            /// </summary>
            /// <param name="message">base message</param>
            /// <param name="value">value</param>
            protected string FormatMessage(string message, string value)
            {
                return string.Format(UX.View.ata.lbq(), Field.DisplayName, message, value);
            }

            /// <summary>
            /// Generate the error message based on literals with a value collection
            /// </summary>
            /// <param name="message">base message</param>
            /// <param name="values">values</param>
            protected string FormatMessage(string message, IEnumerable<string> values)
            {
                // Joins the values with the ata.ibv() separator before putting them into the same
                // message template.
                return string.Format(UX.View.ata.lbq(), Field.DisplayName, message, string.Join(UX.View.ata.ibv(), values));
            }

            /// <summary>
            /// Returns the other part when either part is null or whitespace; when both are present
            /// the separator depends on how the first part ends.
            /// </summary>
            protected internal string CombineMessages(string first, string second)
            {
                // Both parts blank returns the second part as it is, which may be null or
                // whitespace.
                if (string.IsNullOrWhiteSpace(first))
                    return second;
                else if (string.IsNullOrWhiteSpace(second))
                    return first;
                else if (first.EndsWith(UX.View.ata.lbp()))
                    return string.Format(UX.View.ata.Щ(), first, second);
                else
                    return string.Format(UX.View.ata.hws(), first, Environment.NewLine, second);
            }

            /// <summary>
            /// True only when the same ata.iyr() token starts and ends the value; a null value
            /// makes StartsWith throw.
            /// </summary>
            protected bool IsEnclosed(string value)
            {
                return value.StartsWith(UX.View.ata.iyr()) && value.EndsWith(UX.View.ata.iyr());
            }

            /// <summary>
            /// Splits on the ata.iyr() token and rebuilds pieces. A piece ending in ata.hxl() is
            /// rewritten through ata.lbm() and kept in the buffer, so it joins the next piece
            /// instead of standing alone.
            /// </summary>
            protected string[] SplitEnclosedValues(string value)
            {
                String lastContent = String.Empty;
                List<String> contentList = new List<String>();

                StringBuilder tmpSb = new StringBuilder();
                // StringSplitOptions.None keeps empty pieces so that the buffering below sees
                // every boundary.
                var splittedMutipleChoices = value.Split(new string[] { UX.View.ata.iyr() }, StringSplitOptions.None);

                foreach (string s in splittedMutipleChoices)
                {
                    try
                    {
                        if (s.EndsWith(UX.View.ata.hxl()))
                        {
                            tmpSb.AppendFormat(UX.View.ata.lbm(), s);
                        }
                        else
                        {
                            // The buffered text and this piece form one value; whitespace-only
                            // values are dropped and the buffer is cleared.
                            tmpSb.Append(s);
                            lastContent = tmpSb.ToString();
                            if (!string.IsNullOrWhiteSpace(lastContent))
                                contentList.Add(lastContent);
                            tmpSb.Clear();
                        }
                    }
                    catch (Exception err)
                    {
                        // A failing piece is logged with the whole value and skipped, and the
                        // remaining pieces are still processed.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, UX.View.ata.lbn(), UX.View.ata.lbo(), new string[2] { value, err.Message });
                        continue;
                    }
                }

                // Flushes text still buffered after the last piece, for a value ending in a piece
                // that ended with ata.hxl().
                lastContent = tmpSb.ToString();
                if (!string.IsNullOrWhiteSpace(lastContent))
                    contentList.Add(lastContent);

                return contentList.ToArray();
            }

            /// <summary>
            /// Splits RawValue into several values, using the enclosed form when IsEnclosed is true
            /// and ';' otherwise.
            /// </summary>
            protected string[] SplitValues()
            {
                // Without enclosing tokens, empty entries are removed but whitespace ones are
                // kept: "a;;b" gives "a","b", while "a; ;b" gives "a"," ","b".
                if (IsEnclosed(RawValue))
                    return SplitEnclosedValues(RawValue);
                else
                    return RawValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
            }
            #endregion
        }

        /// <summary>
        /// Maps a fixed set of yes and no literals to boolean values; anything else is
        /// NotConvertible.
        /// </summary>
        private sealed class InterpretLiteralBoolean : InterpreterBase
        {
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    // Case-insensitive match against four yes literals and three no literals; a
                    // null RawValue matches neither list and ends as Invalid.
                    string[] literalsYes = { UX.View.ata.lbj(), UX.View.ata.huw(), UX.View.ata.Ч(), UX.View.ata.hyr() };
                    string[] literalsNo = { UX.View.ata.lbk(), UX.View.ata.І(), UX.View.ata.Ф() };

                    if (Array.Exists(literalsYes, (literal) => literal.Equals(this.RawValue, StringComparison.InvariantCultureIgnoreCase)))
                    {
                        // The property gets the ata.Ч() literal and the field gets ata.Е(), so the
                        // two entries can hold different spellings of the same value.
                        this.Result.Properties[0].Value = UX.View.ata.Ч();
                        this.Result.Fields[0].Value = UX.View.ata.Е();
                        this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                        this.Result.Status = SPMetadataStatus.Valid;
                    }
                    else if (Array.Exists(literalsNo, (literal) => literal.Equals(this.RawValue, StringComparison.InvariantCultureIgnoreCase)))
                    {
                        this.Result.Properties[0].Value = UX.View.ata.Ф();
                        this.Result.Fields[0].Value = UX.View.ata.kqb();
                        this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                        this.Result.Status = SPMetadataStatus.Valid;
                    }
                    else
                    {
                        // Unmatched text leaves the pre-built values unset and records the error
                        // message with the raw value.
                        this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                        this.Result.Status = SPMetadataStatus.Invalid;
                        this.Result.Message = this.FormatMessage(UX.View.ata.lbl());
                    }
                });
            }

            public InterpretLiteralBoolean(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.Boolean;
            }
        }

        /// <summary>
        /// Accepts any number parsed with NumberStyles.Any in the invariant culture and writes it
        /// back in invariant form.
        /// </summary>
        private sealed class InterpretLiteralAutoNumber : InterpreterBase
        {
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    double value = 0;
                    // NumberStyles.Any lets thousands separators and parentheses through, so
                    // "1,000" becomes 1000 and "(5)" becomes -5.
                    if (double.TryParse(this.RawValue, NumberStyles.Any, CultureInfo.InvariantCulture, out value))
                    {
                        // The number is written back with the invariant culture, so 1.5 comes out
                        // as "1.5" on every machine.
                        this.Result.Properties[0].Value = value.ToString(CultureInfo.InvariantCulture);
                        this.Result.Fields[0].Value = value.ToString(CultureInfo.InvariantCulture);
                        this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                        this.Result.Status = SPMetadataStatus.Valid;
                    }
                    else
                    {
                        this.Result.Status = SPMetadataStatus.Invalid;
                        this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                        // Text that does not parse leaves both values unset and marks the result
                        // Invalid.
                        this.Result.Message = this.FormatMessage(UX.View.ata.lbi());
                    }
                });
            }

            public InterpretLiteralAutoNumber(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.Double;
            }
        }

        /// <summary>
        /// Checks that a number is a rating between 0 and 5, with the fractional part allowed above
        /// 5 as long as the whole part is 5.
        /// </summary>
        private sealed class InterpretLiteralRating : InterpreterBase
        {
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    double value = 0;
                    if (double.TryParse(this.RawValue, NumberStyles.Any, CultureInfo.InvariantCulture, out value))
                    {
                        // Negative values are rejected before the upper bound is checked, each
                        // with its own message.
                        if (value < 0)
                        {
                            this.Result.ErrorCode = SPMetadataErrorCode.OutOfBound;
                            this.Result.Status = SPMetadataStatus.Invalid;
                            this.Result.Message = this.FormatMessage(UX.View.ata.lbe());
                            return;
                        }
                        // Only the whole part is compared, so 5.9 floors to 5 and passes, while
                        // 6.0 fails.
                        double ceiling = Math.Floor(value);
                        if (ceiling > 5)
                        {
                            this.Result.ErrorCode = SPMetadataErrorCode.OutOfBound;
                            this.Result.Status = SPMetadataStatus.Invalid;
                            this.Result.Message = this.FormatMessage(UX.View.ata.lbf());
                            return;
                        }

                        // Both entries use the same ata.lbg() format string in the invariant
                        // culture.
                        this.Result.Properties[0].Value = value.ToString(UX.View.ata.lbg(), CultureInfo.InvariantCulture);
                        this.Result.Fields[0].Value = value.ToString(UX.View.ata.lbg(), CultureInfo.InvariantCulture);
                        this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                        this.Result.Status = SPMetadataStatus.Valid;
                    }
                    else
                    {
                        this.Result.Status = SPMetadataStatus.Invalid;
                        this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                        this.Result.Message = this.FormatMessage(UX.View.ata.lbh());
                    }
                });
            }

            public InterpretLiteralRating(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.Double;
            }
        }

        /// <summary>
        /// Parses a date/time, rejects values before 1900-01-01 and stores both a site-local text
        /// and a UTC text.
        /// </summary>
        private sealed class InterpretLiteralDateTime : InterpreterBase
        {
            protected override Task InterpretAsync()
            {
                return Task.Run(async () =>
                    {
                        try
                        {               
                            // Task.Run with an async lambda returns a task that completes only
                            // after the awaited time zone lookup and the result updates.
                            DateTime dtm = DateTime.MinValue;
                            // As Input value doesn't have a specified timezone offset/kind, it will by default treated as DateTimeKind.Local 
                            if (this.TryParse(this.RawValue, out dtm) && dtm >= new DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc))
                            {
                                // Fetching the SharePoint site's time zone
                                TimeZoneInfo webTimeZoneInfo = await this.Interpreter.listCache.ParentWeb.TimeZone;

                                // Without a site time zone, the UTC value comes from the machine's
                                // local zone, since parsing gave a Local kind.
                                if (null == webTimeZoneInfo)
                                {
                                    Result.Properties[0].Value = dtm.ToString(UX.View.ata.iaf(), CultureInfo.InvariantCulture);
                                    Result.Fields[0].Value = dtm.ToUniversalTime().ToString(UX.View.ata.jbi(), CultureInfo.InvariantCulture);
                                }
                                else
                                {
                                    // re-assume the value's datetimekind to unspecified type even though value has some kind actually to preserve the wall clock time.
                                    DateTime utcTime, regionalTime, regionalKindUnspecified;
                                    // Removing the Local kind lets ConvertTimeToUtc read the clock
                                    // time in the site zone. For example, 10:00 in a site zone of
                                    // UTC+2 with no daylight saving gives 08:00 UTC.
                                    regionalKindUnspecified = DateTime.SpecifyKind(dtm, DateTimeKind.Unspecified);
                                    // as mentioned, the dtmkind unspecified datetime value will taken as its actual wall clock time when converting
                                    // to corresponding utc time value using TimeZoneInfo.ConvertTimeToUtc
                                    utcTime = TimeZoneInfo.ConvertTimeToUtc(regionalKindUnspecified, webTimeZoneInfo);

                                    // The property keeps the clock time as entered, while the
                                    // field holds the converted UTC time.
                                    Result.Properties[0].Value = regionalKindUnspecified.ToString(UX.View.ata.iaf(), CultureInfo.InvariantCulture);
                                    Result.Fields[0].Value = utcTime.ToString(UX.View.ata.jbi(), CultureInfo.InvariantCulture);
                                }
                                this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                                this.Result.Status = SPMetadataStatus.Valid;
                            }
                            else
                            {
                                // Text that does not parse and dates before 1900 share the same
                                // NotConvertible message.
                                this.Result.Status = SPMetadataStatus.Invalid;
                                this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                                this.Result.Message = this.FormatMessage((UX.View.ata.jbj()));
                            }
                        }
                        catch(Exception ex)
                        {
                            // Any exception, such as a clock time that does not exist in the site
                            // zone, is logged and turned into an Invalid result instead of
                            // faulting the task.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UX.View.ata.jbk(), UX.View.ata.izf(), new String[2] { this.RawValue, ex.Message });
                            this.Result.Status = SPMetadataStatus.Invalid;
                            this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                            this.Result.Message = this.FormatMessage((UX.View.ata.jbj()));
                        }
                    });
            }

            /// <summary>
            /// With no custom format the text is parsed loosely in the current culture; otherwise
            /// it must match the format exactly in the invariant culture.
            /// </summary>
            private Boolean TryParse(string value, out DateTime result)
            {
                if (string.IsNullOrWhiteSpace(this.DateTimeFormat))
                    return DateTime.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, out result);
                
                return DateTime.TryParseExact(value, this.DateTimeFormat, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result);
                    
            }

            public InterpretLiteralDateTime(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }

            /// <summary>
            /// Empty whenever UseCustomDateTimeFormatSpecified is false, even if settings hold a
            /// format.
            /// </summary>
            public string DateTimeFormat
            {
                get
                {
                   return this.Interpreter.UseCustomDateTimeFormatSpecified ? this.Interpreter.settings.MetadataFile.DateTimeFormat : String.Empty;
                }
               
            }
        }

        /// <summary>
        /// Copies the raw text unchanged into both entries with no length limit, so every input,
        /// empty included, is Valid.
        /// </summary>
        private sealed class InterpretLiteralMultiLineText : InterpreterBase
        {
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    this.Result.Properties[0].Value = this.RawValue;
                    this.Result.Fields[0].Value = this.RawValue;
                    this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                    this.Result.Status = SPMetadataStatus.Valid;
                });
            }

            public InterpretLiteralMultiLineText(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                // LongText type, unlike the String type of InterpretLiteralText, which caps text
                // at 255 characters.
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.LongText;
            }
        }

        /// <summary>
        /// Stores text of up to 255 characters; longer text is cut and marked as a warning instead
        /// of being rejected.
        /// </summary>
        private sealed class InterpretLiteralText : InterpreterBase
        {
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    // For example, 300 characters keep the first 255, with status Warning and
                    // LengthExceeded; a null RawValue makes this line throw and the returned task
                    // fault.
                    if (this.RawValue.Length > 255)
                    {
                        this.Result.Properties[0].Value = this.RawValue.Substring(0, 255);
                        this.Result.Fields[0].Value = this.RawValue.Substring(0, 255);
                        this.Result.ErrorCode = SPMetadataErrorCode.LengthExceeded;
                        this.Result.Status = SPMetadataStatus.Warning;
                        // This message is formatted with the display name only, not with
                        // FormatMessage, so the raw value is not repeated.
                        this.Result.Message = string.Format(UX.View.ata.lbd(), this.Field.DisplayName);
                    }
                    else
                    {
                        // Text of 255 characters or fewer, empty included, is copied unchanged and
                        // marked Valid.
                        this.Result.Properties[0].Value = this.RawValue;
                        this.Result.Fields[0].Value = this.RawValue;
                        this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                        this.Result.Status = SPMetadataStatus.Valid;
                    }
                });
            }

            public InterpretLiteralText(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.String;
            }
        }

        private abstract partial class InterpretLiteralChoiceBase : InterpreterBase
        {
            /// <summary>
            /// Filled once by the constructor from the field's Choices list for subclasses to check
            /// values against.
            /// </summary>
            protected readonly List<String> choices = null;

            /// <summary>
            /// Choice values are always stored as String property entries.
            /// </summary>
            public InterpretLiteralChoiceBase(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.String;
                this.choices = field.Choices;
            }
        }
    }
}
