/*
 * Holds one list view's title, URL, id, query, default flag and definition XML as strings. The
 * XPathNavigator constructor reads each value with an XPath query and parses the definition so
 * that ViewFields holds its root element, which view validation walks. The XmlElement constructor
 * reads attributes only, leaving ViewQuery empty and ListViewXml and ViewFields null.
 */
using System.Xml;
using System.Xml.XPath;
using Pelvera.Dockit.Planner.Core.Utilities;
using Core.SharePoint;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SPViewCache
    {
        string _title = string.Empty;
        string _hidden = string.Empty;
        string _serverRelativeUrl = string.Empty;
        string _id = string.Empty;
        string _viewQuery = string.Empty;
        string _listViewXml;
        /// <summary>
        /// Root element of the parsed view definition; null until a parse succeeds or a caller sets
        /// it.
        /// </summary>
        XmlNode _viewFields;

        /// <summary>
        /// Leaves the strings empty and ListViewXml and ViewFields null.
        /// </summary>
        public SPViewCache()
        {

        }

        public SPViewCache(XPathNavigator listView)
        {
            // Each value is looked up relative to the navigator with the claims context's default
            // namespaces.
            _title = listView.SelectSingleNode(Core.Utilities.Constants.DisplayNameViewXPath, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            _serverRelativeUrl = listView.SelectSingleNode(Core.Utilities.Constants.ServerRelativeUrlXPath, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            _id = listView.SelectSingleNode(Core.Utilities.Constants.NameXPath, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            _viewQuery = listView.SelectSingleNode(Core.Utilities.Constants.Paged, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            _hidden = listView.SelectSingleNode(Core.Utilities.Constants.DefaultXPath, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            _listViewXml = listView.SelectSingleNode(Core.Utilities.Constants.XmlDefinition, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            XmlDocument xmlDoc = new XmlDocument();
            // A definition that fails to parse raises XmlException, which is swallowed so
            // construction still succeeds; ViewFields then stays null.
            try
            {
                xmlDoc.LoadXml(_listViewXml);
                _viewFields = xmlDoc.DocumentElement;
            }
            catch (XmlException)
            {
            }
        }

        /// <summary>
        /// Absent attributes leave their fields at the empty default. Id and Name both feed _id,
        /// and Name is read second, so when both exist the Name value wins.
        /// </summary>
        public SPViewCache(XmlElement listView)
        {
            if (listView.Attributes[Core.Utilities.Constants.IdAttribute] != null)
                _id = GetAttributeValueAsString(Core.Utilities.Constants.IdAttribute, listView);
            if (listView.Attributes[Core.Utilities.Constants.DisplayNameViewAttribute] != null)
                _title = GetAttributeValueAsString(Core.Utilities.Constants.DisplayNameViewAttribute, listView);
            if (listView.Attributes[Core.Utilities.Constants.ServerRelativeUrlAttribute] != null)
                _serverRelativeUrl = GetAttributeValueAsString(Core.Utilities.Constants.ServerRelativeUrlAttribute, listView);
            if (listView.Attributes[Core.Utilities.Constants.NameAttribute] != null)
                _id = GetAttributeValueAsString(Core.Utilities.Constants.NameAttribute, listView);
            if (listView.Attributes[Core.Utilities.Constants.DefaultAttribute] != null)
                _hidden = GetAttributeValueAsString(Core.Utilities.Constants.DefaultAttribute, listView);
        }
        /// <summary>
        /// Returns the attribute's value, or an empty string when the node has no such attribute.
        /// </summary>
        private string GetAttributeValueAsString(string attributeName, XmlNode node)
        {
            string value = string.Empty;
            if (node.Attributes[attributeName] != null)
                value = node.Attributes[attributeName].Value;
            return value;
        }

        #region properties

        public string Title
        {
            get
            {
                return _title;
            }
        }
        public string Hidden
        {
            get
            {
                return _hidden;
            }
        }
        public string ServerRelativeUrl
        {
            get
            {
                return _serverRelativeUrl;
            }
        }
        public string Id
        {
            get
            {
                return _id;
            }
        }
        public string ViewQuery
        {
            get
            {
                return _viewQuery;
            }
        }
        public string ListViewXml
        {
            get
            {
                return _listViewXml;
            }
        }
        /// <summary>
        /// Settable, so callers can supply or replace the field XML after construction.
        /// </summary>
        public XmlNode ViewFields
        {
            get
            {
                return _viewFields;
            }
            set
            {
                _viewFields = value;
            }
        }
        #endregion
    }
}
