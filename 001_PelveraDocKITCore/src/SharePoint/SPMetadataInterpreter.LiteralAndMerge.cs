/*
 * Turns one raw SharePoint field value into an SPMetadataResult whose text fits the target site.
 * It checks two special internal names first, then branches on the field type. Some types are
 * copied or have their source web URL swapped for the target web URL in place. Others go to a more
 * specific interpreter, whose Result replaces this one. Source and target webs come from
 * Interpreter.SourceItem and Interpreter.listCache. The merge interpreter joins two finished
 * results, and the code writes only index 0 of each result's Properties and Fields lists, so both
 * lists must already hold an entry.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        private sealed partial class SPMetadataLiteral : InterpreterBase
        {
            /// <summary>
            /// Matching is exact and case-sensitive: "1" and "True" give "Yes", "0" and "False"
            /// give "No". Anything else, such as "true", "yes" or null, gives an empty string.
            /// </summary>
            private string GetYesNoText()
            {
                string rawValue = this.RawValue;
                switch (rawValue)
                {
                    case "1":
                        {
                            return "Yes";
                        }
                    case "True":
                        {
                            return "Yes";
                        }
                    case "0":
                        {
                            return "No";
                        }
                    case "False":
                        {
                            return "No";
                        }
                }
                return string.Empty;
            }

            /// <summary>
            /// Branches that only write values keep the Valid/NoError status set before the switch.
            /// Branches that delegate replace Result wholesale, so the delegate's status and error
            /// code win.
            /// </summary>
            protected override async Task InterpretAsync()
            {
                // An unrecognised raw value still ends up Valid, with empty text in both the
                // property and the field.
                if (string.Equals(Field.InternalName, "IsFormsBased", StringComparison.InvariantCultureIgnoreCase))
                {
                    string yesNo = GetYesNoText();
                    this.Result.Properties[0].Value = yesNo;
                    this.Result.Fields[0].Value = yesNo;
                    this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                    this.Result.Status = SPMetadataStatus.Valid;
                    return;
                }

                if (string.Equals(Field.InternalName, "FileRef", StringComparison.InvariantCultureIgnoreCase))
                {
                    // The last ";#" piece is kept, so "12;#sites/a/Doc.docx" yields
                    // "sites/a/Doc.docx". A value with no separator is kept whole. RawValue must
                    // be non-null here, because Split is called on it directly.
                    string[] fileelements = RawValue.Split(new[] { ";#" }, StringSplitOptions.None);
                    string fName = fileelements.LastOrDefault();
                    if (string.IsNullOrWhiteSpace(fName))
                    {
                        this.Result.Properties[0].Value = string.Empty;
                        this.Result.Fields[0].Value = string.Empty;
                    }
                    else
                    {
                        this.Result.Properties[0].Value = fName;
                        this.Result.Fields[0].Value = fName;
                    }
                    this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                    this.Result.Status = SPMetadataStatus.Valid;
                    return;
                }

                // This is set before the switch so that plain copy cases need not repeat it; the
                // DocumentType branch may later overwrite it with Invalid.
                this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                this.Result.Status = SPMetadataStatus.Valid;

                switch (Field.FieldType)
                {
                    case "Boolean":
                        {
                            this.Result.Properties[0].Type = SPDictionaryEntryValueType.Boolean;
                            this.Result.Properties[0].Value = this.RawValue;
                            this.Result.Fields[0].Value = this.RawValue;
                            break;
                        }
                    case "Text":
                        {
                            // Rebases a DocumentType link from the source web to the target web,
                            // trying ParentWeb.Url first and then Context.Web.Url. IndexOf ignores
                            // case but string.Replace is ordinal, so a match that differs only in
                            // case leaves the raw value unchanged.
                            if (Field.InternalName == "DocumentType")
                            {
                                string classificationType = string.Empty;
                                try
                                {
                                    if (RawValue.IndexOf(Interpreter.SourceItem.ContainingList.ParentWeb.Url,
                                        StringComparison.InvariantCultureIgnoreCase) > -1)
                                    {
                                        classificationType = RawValue.Replace(Interpreter.SourceItem.ContainingList.ParentWeb.Url,
                                            Interpreter.listCache.ParentWeb.Url);
                                    }
                                    else if (RawValue.IndexOf(Interpreter.SourceItem.ContainingList.Context.Web.Url,
                                        StringComparison.InvariantCultureIgnoreCase) > -1)
                                    {
                                        classificationType = RawValue.Replace(Interpreter.SourceItem.ContainingList.Context.Web.Url,
                                            Interpreter.listCache.Context.Web.Url);
                                    }
                                    // Strips the list view suffix, so
                                    // ".../Docs/Forms/AllItems.aspx" becomes ".../Docs". The same
                                    // case rule applies: a differently cased suffix is detected
                                    // but not removed.
                                    if (classificationType.IndexOf("/Forms/AllItems.aspx", StringComparison.InvariantCultureIgnoreCase) > -1)
                                    {
                                        classificationType = classificationType.Replace("/Forms/AllItems.aspx","");
                                    }
                                    // If neither web URL occurs in RawValue, classificationType is
                                    // still empty at this point. The raw value is then not kept,
                                    // and the field is reported as not convertible.
                                    if (string.IsNullOrWhiteSpace(classificationType))
                                    {
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPMetadataLiterals::Text::InterpretAsync", "Err_DocumentTypeError", RawValue,
                                            "Invalid children retrieved from document syntax preset.");
                                        this.Result.Status = SPMetadataStatus.Invalid;
                                        this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                                        this.Result.Message = FormatMessage("Document type not exists.");
                                    }
                                    else
                                    {
                                        this.Result.Properties[0].Value = classificationType;
                                        this.Result.Fields[0].Value = classificationType;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any exception thrown while reaching the source or target
                                    // webs is logged and turned into the same
                                    // Invalid/NotConvertible result as an unmatched URL.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPMetadataLiterals::Text::InterpretAsync", "Err_DocumentTypeError", RawValue,ex.Message);
                                    this.Result.Status = SPMetadataStatus.Invalid;
                                    this.Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                                    this.Result.Message = FormatMessage("Document type not exists.");
                                }
                            }
                            else
                            {
                                this.Result.Properties[0].Value = this.RawValue;
                                this.Result.Fields[0].Value = this.RawValue;
                            }
                            break;
                        }
                    case "Choice":
                    case "MultiChoice":
                    case "GridChoice":
                        {
                            // TextInterpreter handles all three choice types. Its Result object
                            // replaces this one, including status and message.
                            TextInterpreter choiceInterpreter = new TextInterpreter(Field, Interpreter);
                            await choiceInterpreter.InterpretAsync(this.RawValue);
                            this.Result = choiceInterpreter.Result;
                            break;
                        }
                    case "DateTime":
                        {
                            InterpretLiteralDateTime dateTimeInterpreter = new InterpretLiteralDateTime(this.Field,
                                this.Interpreter);

                            await dateTimeInterpreter.InterpretAsync(RawValue);

                            this.Result = dateTimeInterpreter.Result;
                            break;
                        }
                    case "Note":
                        {
                            this.Result.Properties[0].Type = SPDictionaryEntryValueType.LongText;
                            this.Result.Properties[0].Value = this.RawValue;
                            this.Result.Fields[0].Value = this.RawValue;
                            break;
                        }
                    case "URL":
                        {
                            // Replaces only the first occurrence of the source web path, found by
                            // a case-sensitive IndexOf, with the target web's server-relative URL.
                            // The two root cases keep exactly one slash at the join.
                            var result1 = this.RawValue;

                            //From the list
                            var sourceWebFullUrl = Interpreter.SourceItem.ContainingList.WebFullUrl;
                            //From the target web
                            var targetWebFullUrl = Interpreter.listCache.ParentWeb.ServerRelativeUrl;
                            var indexOf = RawValue.IndexOf(sourceWebFullUrl);
                            var lenToRemove = sourceWebFullUrl.Length;
                            if (indexOf < 0)
                            {
                                result1 = RawValue;
                            }
                            else if (string.Equals(sourceWebFullUrl, "/"))
                            {
                                // Source at the root: for raw "/Lists/x" with target "/sites/b",
                                // one character is removed at index 0 and "/sites/b/" is inserted,
                                // giving "/sites/b/Lists/x".
                                result1 = ExtensionMethods.Stuff(RawValue, indexOf, lenToRemove, targetWebFullUrl.TrimEnd(new char[] { '/' }) + "/");
                            }
                            else if (string.Equals(targetWebFullUrl, "/"))
                            {
                                // Target at the root: for raw "/sites/a/Lists/x" with source
                                // "/sites/a", the prefix is removed and the slash that followed it
                                // remains, giving "/Lists/x".
                                result1 = ExtensionMethods.Stuff(RawValue, indexOf, lenToRemove, "");
                            }
                            else
                            {
                                // General case: "/sites/a/Lists/x" with target "/sites/b" becomes
                                // "/sites/b/Lists/x".
                                result1 = ExtensionMethods.Stuff(RawValue, indexOf, lenToRemove, targetWebFullUrl);
                            }

                            this.Result.Properties[0].Value = result1;
                            this.Result.Fields[0].Value = result1;
                            break;
                        }
                    case "Image":
                        {
                            var imageUrl = this.RawValue;
                            var sourceWebFullUrl = Interpreter.SourceItem.ContainingList.WebFullUrl;
                            var targetWebFullUrl = Interpreter.listCache.ParentWeb.ServerRelativeUrl;
                            // Unlike the URL case, detection ignores case but Replace is ordinal.
                            // Every exact-case occurrence is replaced, not just the first, and
                            // there is no special handling for a root "/".
                            if (RawValue.IndexOf(sourceWebFullUrl, StringComparison.InvariantCultureIgnoreCase) > -1)
                            {
                                imageUrl = RawValue.Replace(sourceWebFullUrl, targetWebFullUrl);
                            }

                            this.Result.Properties[0].Value = imageUrl;
                            this.Result.Fields[0].Value = imageUrl;
                            break;
                        }
                    case "Number":
                    case "Integer":
                    case "Currency":
                    case "Counter":
                        {
                            // All four numeric types are tagged Double, but the raw text is stored
                            // as is; no parsing or formatting happens here.
                            this.Result.Properties[0].Type = SPDictionaryEntryValueType.Double;
                            this.Result.Properties[0].Value = this.RawValue;
                            this.Result.Fields[0].Value = this.RawValue;
                            break;
                        }
                    case "User":
                        {
                            // A User field flagged for multiple values goes through the same
                            // multi-user path as UserMulti. The break inside the if stops the
                            // single-value result from being overwritten.
                            if (!this.Field.AllowMultipleValues)
                            {
                                UserInterpreter userInterpreter = new UserInterpreter(this.Field, this.Interpreter);

                                await userInterpreter.InterpretAsync(this.RawValue);

                                this.Result = userInterpreter.Result;
                                break;
                            }

                            MultiUserInterpreter userMultiInterpreter = new MultiUserInterpreter(this.Field, this.Interpreter);

                            await userMultiInterpreter.InterpretAsync(this.RawValue);

                            this.Result = userMultiInterpreter.Result;
                            break;
                        }
                    case "UserMulti":
                        {
                            MultiUserInterpreter userMultiInterpreter = new MultiUserInterpreter(this.Field, this.Interpreter);

                            await userMultiInterpreter.InterpretAsync(this.RawValue);

                            this.Result = userMultiInterpreter.Result;
                            break;
                        }
                    case "ContentTypeIdFieldType":
                        {
                            this.Result.Properties[0].Type = SPDictionaryEntryValueType.String;
                            this.Result.Properties[0].Value = this.RawValue;
                            this.Result.Fields[0].Value = this.RawValue;
                            break;
                        }
                    case "TaxonomyFieldTypeMulti":
                        {
                            this.Result.Properties[0].Type = SPDictionaryEntryValueType.String;
                            this.Result.Properties[0].Value = this.RawValue;
                            // Only the field value gets a trailing ";"; the property keeps the raw
                            // text.
                            this.Result.Fields[0].Value = this.RawValue + ";";
                            break;
                        }
                    case "Lookup":
                        {
                            // Single and multi lookups use different interpreter classes,
                            // LookupInterpreter and LookupFieldInterpreter.
                            LookupInterpreter lookupInterpreter = new LookupInterpreter(this.Field, this.Interpreter);
                            await lookupInterpreter.InterpretAsync(this.RawValue);
                            this.Result = lookupInterpreter.Result;
                            break;
                        }
                    case "LookupMulti":
                        {
                            LookupFieldInterpreter lookupMultiInterpreter = new LookupFieldInterpreter(this.Field, this.Interpreter);
                            await lookupMultiInterpreter.InterpretAsync(this.RawValue);
                            this.Result = lookupMultiInterpreter.Result;
                            break;
                        }
                    case "TaxonomyFieldType":
                        {
                            SPMetadataTextSingleRenderer taxonomySingleInterpreter = new SPMetadataTextSingleRenderer(Field, Interpreter);

                            await taxonomySingleInterpreter.InterpretAsync(RawValue);

                            this.Result = taxonomySingleInterpreter.Result;
                            break;
                        }
                    default:
                        {
                            // Unlisted field types are copied unchanged. They keep the Valid
                            // status and whatever property Type the result already carried.
                            this.Result.Properties[0].Value = this.RawValue;
                            this.Result.Fields[0].Value = this.RawValue;
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Combines an already interpreted result with a supportive one into a fresh Result.
        /// Properties are joined as display text with ", " and fields with the ";#" separator.
        /// </summary>
        private sealed class SPMetadataMergeInterpreter : InterpreterBase
        {
            /// <summary>
            /// Neither input result is modified. On success both are only read; on failure the
            /// supportive instance itself becomes this Result.
            /// </summary>
            private SPMetadataResult originalResult;
            private SPMetadataResult supportiveResult;

            public SPMetadataMergeInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter, SPMetadataResult originalResult, SPMetadataResult supportiveResult)
                : base(field, interpreter)
            {
                this.Result.Properties[0].Type = SPDictionaryEntryValueType.String;
                this.originalResult = originalResult;
                this.supportiveResult = supportiveResult;
            }

            /// <summary>
            /// The merge runs on a thread pool task. The returned Task completes once Result has
            /// been assigned, either by the merge or by the catch.
            /// </summary>
            protected override Task InterpretAsync()
            {
                return Task.Run(() =>
                {
                    try
                    {
                        // A null original property value yields an empty builder, so the
                        // supportive value is then used alone with no leading ", ".
                        StringBuilder propertyValue = new StringBuilder(originalResult.Properties[0].Value);
                        // The trailing ";#" is removed first so that appending ";#" does not
                        // double the separator. A null field value throws inside
                        // TrimTrailingSeparator and reaches the catch.
                        StringBuilder fieldValue = new StringBuilder(TrimTrailingSeparator(originalResult.Fields[0].Value));

                        if (propertyValue.Length == 0)
                        {
                            propertyValue.Append(supportiveResult.Properties[0].Value);
                        }
                        else
                        {
                            // With original "A" and supportive "B" the property becomes "A, B".
                            propertyValue.AppendFormat(", {0}", supportiveResult.Properties[0].Value);
                        }

                        if (fieldValue.Length == 0)
                        {
                            fieldValue.Append(supportiveResult.Fields[0].Value);
                        }
                        else
                        {
                            // With original field "1;#A;#" and supportive "2;#B", the trim gives
                            // "1;#A", and the result is "1;#A;#2;#B".
                            fieldValue.AppendFormat(";#{0}", supportiveResult.Fields[0].Value);
                        }

                        this.Result.Properties[0].Value = propertyValue.ToString();
                        this.Result.Fields[0].Value = fieldValue.ToString();
                        this.Result.ErrorCode = SPMetadataErrorCode.NoError;
                        this.Result.Status = SPMetadataStatus.Valid;
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPMetadataLiterals::Merge::InterpretAsync", "Err_DocumentTypeError",
                            Field.DisplayName, Field.InternalName, Field.ParentList.ServerRelativeUrl, ex.Message);
                        // On any failure the original result's contribution is dropped. The
                        // supportive result object is returned as is, keeping its own status and
                        // values.
                        this.Result = supportiveResult;
                    }
                });
            }

            /// <summary>
            /// Removes only one trailing ";#" and trims whitespace left before it. A value that
            /// does not end with the separator is returned untrimmed.
            /// </summary>
            private string TrimTrailingSeparator(string value)
            {
                if (value.EndsWith(";#"))
                {
                    int index = value.LastIndexOf(";#");
                    return value.Substring(0, index).Trim();
                }
                return value;
            }
        }
    }

    public static class ExtensionMethods
    {
        /// <summary>
        /// Replaces length characters starting at start with replaceText, so "abcdef".Stuff(1, 2,
        /// "XY") gives "aXYdef". Remove throws ArgumentOutOfRangeException if the range runs past
        /// the end of the string.
        /// </summary>
        public static string Stuff(this string str, int start, int length, string replaceText)
        {
            return str.Remove(start, length).Insert(start, replaceText);
        }
    }

    /// <summary>
    /// Carries one interpretation outcome. The interpreters above read and write only Properties[0]
    /// and Fields[0]; Message is set only by the DocumentType error path shown here.
    /// </summary>
    public sealed class SPMetadataResult
    {
        public SPMetadataStatus Status { get; set; }
        public SPMetadataErrorCode ErrorCode { get; set; }
        public List<DictionaryEntry> Properties { get; set; }
        public List<SPField> Fields { get; set; }
        public string Message { get; set; }
    }
}
