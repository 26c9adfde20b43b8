using System;
using System.Xml;

namespace Pelvera.DocKIT.Core.SharePoint
{
    // The feature that provides the content type, as its schema names it (empty when none does).
    public partial class SPContentTypeCache
    {
        public string FeatureId {
            get {
                if (String.IsNullOrEmpty(_xml)) return String.Empty;
                var schema = new XmlDocument();
                schema.LoadXml(_xml);
                return schema.DocumentElement?.GetAttribute("FeatureId") ?? String.Empty;
            }
        }
    }
}
