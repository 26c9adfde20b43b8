/*
 * Keeps a list of source-to-target permission pairs and saves or loads it as XML at a path the
 * caller supplies. Each pair is stored as a Permission element carrying Source and Target
 * attributes.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("PermissionMappingSetting", Namespace = "http://schemas.pelvera.com/dockit365/permissionMappingSetting/")]
    public class PermissionMappingSetting
    {
        /// <summary>
        /// Nothing here prevents two entries with the same Source, and no lookup over the list is
        /// defined in this class.
        /// </summary>
        [XmlArray("Permissions")]
        [XmlArrayItem("Permission")]
        public List<PermissionMapping> PermissionMappingItems = new List<PermissionMapping>();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<PermissionMappingSetting>.SerializeAsync(this, filePath);
        }

        public static Task<PermissionMappingSetting> LoadAsync(string filePath)
        {
            return XmlSerializationManager<PermissionMappingSetting>.DeserializeAsync(filePath);
        }
    }

    [Serializable]
    public class PermissionMapping
    {
        [XmlAttribute]
        public string Source
        {
            get;
            set;
        }

        [XmlAttribute]
        public string Target
        {
            get;
            set;
        }

    }

}
