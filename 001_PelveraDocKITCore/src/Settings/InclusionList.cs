/*
 * Persists three string lists (site features, list views and list columns) as one XML document at
 * a caller-given path through XmlSerializationManager.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("InclusionList", Namespace = "http://schemas.pelvera.com/dockit365/InclusionList/")]
    public class InclusionList
    {
        public Task SaveAsync(string path)
        {
            return XmlSerializationManager<InclusionList>.SerializeAsync(this, path);
        }

        public static Task<InclusionList> LoadProjectAsync(string path)
        {
            return XmlSerializationManager<InclusionList>.DeserializeAsync(path);
        }



        /// <summary>
        /// The element names in these attributes are the on-disk format; changing any of them,
        /// ListColum included, stops existing files from filling that list.
        /// </summary>
        [XmlArray("SiteFeatures")]
        [XmlArrayItem("SiteFeature")]
        public List<string> SiteFeatureItems = new List<string>();

        [XmlArray("ListViews")]
        [XmlArrayItem("ListView")]
        public List<string> ListViewItems = new List<string>();


        [XmlArray("ListColumns")]
        [XmlArrayItem("ListColum")]
        public List<string> ListColumnItems = new List<string>();

    }
}
