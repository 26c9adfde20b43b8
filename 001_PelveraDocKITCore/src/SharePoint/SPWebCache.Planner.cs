using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;

namespace Pelvera.DocKIT.Core.SharePoint
{
    // The site details the pre-migration checks read: last change, language, own permissions and
    // the site columns, each from the web's REST resource.
    public partial class SPWebCache
    {
        private const string PlannerWebQuery = "{0}/_api/web?$select=LastItemModifiedDate,HasUniqueRoleAssignments";
        private const string PlannerWebFieldsQuery = "{0}/_api/web/fields";
        private const string PlannerProperties = "//m:properties";

        private Task<XPathNavigator> _plannerWebInfo;
        private Task<List<SPFieldCache>> _webCacheFields;

        private Task<XPathNavigator> PlannerWebInfo => _plannerWebInfo ?? (_plannerWebInfo = ReadPlannerWebInfoAsync());

        private async Task<XPathNavigator> ReadPlannerWebInfoAsync() {
            var document = await context.GetDocumentAsync(String.Format(PlannerWebQuery, url.AbsolutePath.TrimEnd('/')), true);
            return document.CreateNavigator().SelectSingleNode(PlannerProperties, SPOnlineClaimsContext.DefaultNamespaces);
        }

        public string Language => WebLanguage;

        public DateTime LastModified {
            get {
                var value = Task.Run(() => PlannerWebInfo).Result?.SelectSingleNode("d:LastItemModifiedDate", SPOnlineClaimsContext.DefaultNamespaces)?.Value;
                return String.IsNullOrEmpty(value) ? DateTime.MinValue : XmlConvert.ToDateTime(value, XmlDateTimeSerializationMode.Local);
            }
        }

        public Task<bool> HasUniquePermission => ReadHasUniquePermissionAsync();

        private async Task<bool> ReadHasUniquePermissionAsync() {
            var value = (await PlannerWebInfo)?.SelectSingleNode("d:HasUniqueRoleAssignments", SPOnlineClaimsContext.DefaultNamespaces)?.Value;
            return String.Equals(value, "true", StringComparison.OrdinalIgnoreCase);
        }

        public Task<List<SPFieldCache>> WebCacheFields => _webCacheFields ?? (_webCacheFields = ReadWebFieldsAsync());

        private async Task<List<SPFieldCache>> ReadWebFieldsAsync() {
            var document = await context.GetDocumentAsync(String.Format(PlannerWebFieldsQuery, url.AbsolutePath.TrimEnd('/')), true);
            var fields = new List<SPFieldCache>();
            foreach (XPathNavigator field in document.CreateNavigator().Select(PlannerProperties, SPOnlineClaimsContext.DefaultNamespaces)) {
                fields.Add(new SPFieldCache(null, field));
            }
            return fields;
        }
    }
}
