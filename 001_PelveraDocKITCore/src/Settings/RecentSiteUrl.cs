/*
 * Remembers recently used target and source sites as two lists of name and URL pairs in one XML
 * document. SaveAsync always writes to a fixed file under Product.ProjectsFolderPath, while
 * LoadProjectAsync reads whatever path it is given. A round trip therefore needs the caller to
 * pass that same combined path.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;
using System.IO;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("RecentSiteUrlSettings", Namespace = "http://schemas.pelvera.com/dockit365/RecentSiteUrlSettings/")]
    public class RecentSiteUrl
    {
        [XmlArray("RecentSiteUrls")]
        [XmlArrayItem("RecentSiteUrl")]
        public List<RecentSiteItem> RecentSites = new List<RecentSiteItem>();

        [XmlArray("RecentSourceUrls")]
        [XmlArrayItem("RecentSourceUrl")]
        public List<RecentSourceSiteItem> RecentSourceSites = new List<RecentSourceSiteItem>();
        public Task SaveAsync()
        {
            // Creating the projects folder first lets the first save succeed where the folder does
            // not yet exist.
            if (!Directory.Exists(Product.ProjectsFolderPath))
            {
                Directory.CreateDirectory(Product.ProjectsFolderPath);
            }
            var filePath = System.IO.Path.Combine(Product.ProjectsFolderPath, ProjectSettings.RECENT_SITE_URL);
            return XmlSerializationManager<RecentSiteUrl>.SerializeAsync(this, filePath);
        }

        public static Task<RecentSiteUrl> LoadProjectAsync(string name)
        {
            return XmlSerializationManager<RecentSiteUrl>.DeserializeAsync(name);
        }


    }

    /// <summary>
    /// Its two properties have no XmlAttribute, so they are written as child elements, unlike the
    /// attribute-style entries in the other settings types.
    /// </summary>
    [Serializable]
    public class RecentSiteItem
    {
        public string SiteName
        {
            get;
            set;
        }

        public string SiteUrl
        {
            get;
            set;
        }
    }

    [Serializable]
    public class RecentSourceSiteItem
    {
        public string SiteName
        {
            get;
            set;
        }

        public string SiteUrl
        {
            get;
            set;
        }
    }
}
