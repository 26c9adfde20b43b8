using System.Collections.Generic;
using System.Globalization;
using System.Xml.XPath;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// One field of a list: its names, type, visibility, choices and currency locale.
    /// </summary>
    public sealed class SPFieldCache
    {
        internal SPFieldCache(XPathNavigator properties)
        {
            InternalName = SPListCache.Value(properties, "d:InternalName");
            DisplayName = SPListCache.Value(properties, "d:Title");
            FieldType = SPListCache.Value(properties, "d:TypeAsString");
            int kind;
            int.TryParse(SPListCache.Value(properties, "d:FieldTypeKind"), NumberStyles.Integer, CultureInfo.InvariantCulture, out kind);
            FieldTypeKind = kind;
            Hidden = SPListCache.Value(properties, "d:Hidden") == "true";
            int locale;
            int.TryParse(SPListCache.Value(properties, "d:CurrencyLocaleId"), NumberStyles.Integer, CultureInfo.InvariantCulture, out locale);
            CurrencyLocaleId = locale;
            Choices = new List<string>();
            foreach (XPathNavigator choice in properties.Select("d:Choices/d:element", SPClaimsContext.DefaultNamespaces))
            {
                Choices.Add(choice.Value);
            }
        }

        public string InternalName { get; }
        public string DisplayName { get; }
        public string FieldType { get; }
        public int FieldTypeKind { get; }
        public bool Hidden { get; }
        public int CurrencyLocaleId { get; }
        public List<string> Choices { get; }
    }
}
