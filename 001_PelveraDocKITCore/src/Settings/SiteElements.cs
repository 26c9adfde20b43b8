/*
 * XML-serializable switches choosing which site elements migrate, written under the type name
 * SiteSettings; field initializers act as defaults for missing entries.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("SiteSettings")]
    public class SiteElements
    {
        /// <summary>
        /// Element names carry a Site prefix that the fields drop, except UserAlerts, which maps to
        /// Alerts.
        /// </summary>
        [XmlElement("SiteContentType")]
        public bool ContentType = false;

        [XmlElement("SitePermission")]
        public bool Permission = true;

        [XmlElement("SiteFeatures")]
        public bool Features = true;

        [XmlElement("IncludeSiteFeatures")]
        public bool IncludeFeatures = false;

        [XmlElement("SiteWorkFlows")]
        public bool WorkFlows = false;

        [XmlElement("SiteWorkFlowHistory")]
        public bool WorkFlowHistory = false;

        [XmlElement("SiteMasterPages")]
        public bool MasterPages = false;

        [XmlElement("SiteThemes")]
        public bool Themes = false;

        [XmlElement("SiteWebParts")]
        public bool WebParts = true;

        [XmlElement("UserAlerts")]
        public bool Alerts = true;

        /// <summary>
        /// These last three are XML attributes rather than elements, all on by default.
        /// </summary>
        [XmlAttribute]
        public bool RetainQuickLaunch = true;

        [XmlAttribute]
        public bool RetainTopLinks = true;

        [XmlAttribute]
        public bool SetHomePage = true;
    }
}
