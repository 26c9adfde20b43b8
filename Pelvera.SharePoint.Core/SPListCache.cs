using System;
using System.Collections.Generic;
using System.Globalization;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// One list of a web as the export reads it: title, item count, base type, root folder, and
    /// after MountAsync its fields and content types.
    /// </summary>
    public class SPListCache
    {
        private readonly SPClaimsContext _context;
        private readonly string _listUrl;

        public SPListCache(SPClaimsContext context, SPWebInfo parentWeb, Guid listID)
        {
            _context = context;
            ID = listID;
            ParentWeb = new SPWebCache(context, parentWeb.Url);
            _listUrl = string.Format("{0}/_api/web/lists(guid'{1}')", parentWeb.Url.TrimEnd('/'), listID);
            CachedFields = new List<SPFieldCache>();
            CachedContentTypes = new List<SPContentTypeCache>();
        }

        public Guid ID { get; }
        public string Title { get; private set; }
        public int ItemCount { get; private set; }
        public SPBaseType BaseType { get; private set; }
        public string ParentWebUrl { get; private set; }
        public string ServerRelativeUrl { get; private set; }
        public SPWebCache ParentWeb { get; }
        public List<SPFieldCache> CachedFields { get; private set; }
        public List<SPContentTypeCache> CachedContentTypes { get; private set; }

        /// <summary>
        /// Reads the list, its root folder, fields and content types. Must run before any of them
        /// is read.
        /// </summary>
        public async Task MountAsync()
        {
            XPathNavigator list = Properties(await _context.GetDocumentAsyncWithRetry(_listUrl));
            Title = Value(list, "d:Title");
            ItemCount = int.Parse(Value(list, "d:ItemCount"), CultureInfo.InvariantCulture);
            BaseType = (SPBaseType)int.Parse(Value(list, "d:BaseType"), CultureInfo.InvariantCulture);
            ParentWebUrl = Value(list, "d:ParentWebUrl");
            ServerRelativeUrl = Value(Properties(await _context.GetDocumentAsyncWithRetry(_listUrl + "/RootFolder")), "d:ServerRelativeUrl");

            var fields = new List<SPFieldCache>();
            foreach (XPathNavigator field in Entries(await _context.GetDocumentAsyncWithRetry(_listUrl + "/fields")))
            {
                fields.Add(new SPFieldCache(field));
            }
            CachedFields = fields;

            var contentTypes = new List<SPContentTypeCache>();
            foreach (XPathNavigator contentType in Entries(await _context.GetDocumentAsyncWithRetry(_listUrl + "/contenttypes")))
            {
                contentTypes.Add(new SPContentTypeCache(contentType));
            }
            CachedContentTypes = contentTypes;
        }

        internal static XPathNavigator Properties(XPathDocument document)
        {
            return document.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
        }

        internal static XPathNodeIterator Entries(XPathDocument document)
        {
            return document.CreateNavigator().Select("//atom:entry/atom:content/m:properties", SPClaimsContext.DefaultNamespaces);
        }

        internal static string Value(XPathNavigator properties, string path)
        {
            XPathNavigator node = properties.SelectSingleNode(path, SPClaimsContext.DefaultNamespaces);
            return node == null ? string.Empty : node.Value;
        }
    }
}
