using System.IO;
using System.Linq;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        /// <summary>The full name of the source item whose metadata is interpreted.</summary>
        private string EntryFullName => azureSourceItem?.FullName ?? sourceItemInfo?.FullName;

        /// <summary>The migrated item, with the source list it comes from.</summary>
        private Azure.CMPackageCloudStorageClient.SourceItemInfo SourceItem => azureSourceItem;

        private partial class ListReferenceInterpreter
        {
            public ListReferenceInterpreter(SPFieldCache field, SPMetadataInterpreter interpreter) : base(field, interpreter) { }
        }

        private abstract partial class InterpreterBase
        {
            /// <summary>True for a managed metadata value, "Label|TermGuid" with ';' between values.</summary>
            protected bool IsTaxonomyField(string value) => value.IndexOf('|') > 0 &&
                value.Split(new[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries).All(v => v.IndexOf('|') > 0 && System.Guid.TryParse(v.Substring(v.IndexOf('|') + 1), out _));

            /// <summary>The labels of a managed metadata value.</summary>
            protected string[] ParseTaxonomyFieldValue(string value) =>
                value.Split(new[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries).Select(v => v.Substring(0, v.IndexOf('|'))).ToArray();
        }

        private abstract partial class ChoiceInterpretTaskBase
        {
            protected ChoiceInterpretTaskBase(SPFieldCache field, SPMetadataInterpreter interpreter) : base(field, interpreter) { }
        }

        private sealed partial class SPMetadataLiteral
        {
            public SPMetadataLiteral(SPFieldCache field, SPMetadataInterpreter interpreter) : base(field, interpreter) { }
        }

        private sealed partial class ContentTypeSetter
        {
            public ContentTypeSetter(SPFieldCache field, SPMetadataInterpreter interpreter) : base(field, interpreter) { }
        }

        private partial class LookupInterpreter
        {
            /// <summary>Resolves the value as the lookup field interpreter does and takes its result.</summary>
            private async Task InterpretLookupAsync()
            {
                var lookup = new LookupFieldInterpreter(Field, Interpreter);
                await lookup.InterpretAsync(RawValue);
                Result = lookup.Result;
            }
        }

        private abstract partial class LookupFieldInterpreterBase
        {
            protected LookupFieldInterpreterBase(SPFieldCache field, SPMetadataInterpreter interpreter) : base(field, interpreter) { }
        }

        private sealed partial class BusinessDataFieldInterpreter
        {
            /// <summary>Splits "property|value" at its first '|'; false when there is none to split at.</summary>
            private bool TrySplitInstanceKeyParts(string value, out string propertyName, out string propertyValue)
            {
                int at = value.IndexOf('|');
                propertyName = at > 0 ? value.Substring(0, at) : null;
                propertyValue = at > 0 ? value.Substring(at + 1) : null;
                return at > 0;
            }
        }
    }

    internal static class FormatInfoExtensions
    {
        /// <summary>The format text with its arguments filled in.</summary>
        internal static string AddFormatInfo(this string format, params object[] args) => string.Format(format, args);
    }
}
