using System.Xml.XPath;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// One content type of a list: its id string and name.
    /// </summary>
    public sealed class SPContentTypeCache
    {
        internal SPContentTypeCache(XPathNavigator properties)
        {
            ID = SPListCache.Value(properties, "d:StringId");
            Name = SPListCache.Value(properties, "d:Name");
        }

        public string ID { get; }
        public string Name { get; }
    }
}
