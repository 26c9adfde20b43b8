/*
 * Keeps lists of recently used site and source-site entries and stores them as XML. SaveAsync
 * always writes to a fixed file under ListMetadataCollatorSettings.ProjectsFolderPath, creating
 * that folder if needed. LoadProjectAsync reads whatever path it is given, so reading back a saved
 * list needs that same combined path.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using System.Threading.Tasks;
using ListMetadataCollator.Model;
using Pelvera.DocKIT.Core;

namespace ListMetadataCollator
{
    [Serializable]
    [XmlType("RecentSiteUrlSettings", Namespace = "http://schemas.pelvera.com/dockitarchiver/RecentSiteUrlSettings/")]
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
            // The folder is created here because SaveAsync may run before any project has been
            // saved.
            if (!Directory.Exists(ListMetadataCollatorSettings.ProjectsFolderPath))
            {
                Directory.CreateDirectory(ListMetadataCollatorSettings.ProjectsFolderPath);
            }
            var FilePath = Path.Combine(ListMetadataCollatorSettings.ProjectsFolderPath, ListMetadataCollatorSettings.RECENT_SITE_URL);
            return XmlSerializationManager<RecentSiteUrl>.SerializeAsync(this, FilePath);


        }

        /// <summary>
        /// Treats name as the full file path. It is not combined with ProjectsFolderPath.
        /// </summary>
        public static Task<RecentSiteUrl> LoadProjectAsync(string name)
        {
            return XmlSerializationManager<RecentSiteUrl>.DeserializeAsync(name);
        }
    }
    /// <summary>
    /// Each property is written as a child element of a RecentSiteUrl entry.
    /// </summary>
    public class RecentSiteItem
    {
        public string SiteName { get; set; }
        public string SiteUrl { get; set; }
        public string SourceSiteName { get; set; }
        public string SourceSiteUrl { get; set; }
    }

    [Serializable]
    public class RecentSourceSiteItem
    {
        public string SiteName { get; set; }
        public string SiteUrl { get; set; }
    }
}
