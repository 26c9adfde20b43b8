/*
 * Two small XML types: SiteSettings holds whether subsites migrate, off by default, and
 * SourceSiteSettings holds a source URL and user name, both empty by default.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("SiteSettings")]
    public class SiteSettings
    {
        [XmlElement("MigrateSubSites")]
        public bool MigrateSubSites;
    }

    [Serializable]
    [XmlType("SourceSiteSettings")]
    public class SourceSiteSettings
    {
        [XmlElement("Url")]
        public string Url = string.Empty;

        [XmlElement("UserName")]
        public string UserName = string.Empty;
    }
}
