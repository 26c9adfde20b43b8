using System.Xml;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public static class XmlHelper
    {
        /// <summary>The XML text as a document.</summary>
        public static XmlDocument ToXmlDocument(string xml)
        {
            var document = new XmlDocument();
            document.LoadXml(xml);
            return document;
        }
    }
}
