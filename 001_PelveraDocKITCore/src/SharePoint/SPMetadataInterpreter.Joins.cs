using System.IO;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        /// <summary>The full name of the source item whose metadata is interpreted.</summary>
        private string EntryFullName => azureSourceItem?.FullName ?? sourceItemInfo?.FullName;

        private partial class nv
        {
            public nv(SPFieldCache field, SPMetadataInterpreter interpreter) : base(field, interpreter) { }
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
