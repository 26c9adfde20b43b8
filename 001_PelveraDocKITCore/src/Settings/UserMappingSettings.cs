/*
 * Stores user mappings in two XML lists, resolved users and unresolved ones, at a caller-given
 * path. IsMapped is not serialized, so LoadAsync restores it after reading by marking every entry
 * of the mapped list. Entries read into UnresolvedUsers keep the default of false.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("UserMappingSettings", Namespace = "http://schemas.pelvera.com/dockit365/UserMappingSettings/")]
    public class UserMappingSettings
    {
        [XmlArray("Users")]
        [XmlArrayItem("User")]
        public List<UserMapping> UserMappingItems = new List<UserMapping>();

        [XmlArray("UnresolvedUsers")]
        [XmlArrayItem("UnresolvedUser")]
        public List<UserMapping> UnresolvedUsers = new List<UserMapping>();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<UserMappingSettings>.SerializeAsync(this, filePath);
        }

        public static async Task<UserMappingSettings> LoadAsync(string filePath)
        {
            var settings = await XmlSerializationManager<UserMappingSettings>.DeserializeAsync(filePath);
            // Must run after deserialization: the flag is never read from the file, so without
            // this step every loaded mapping would report false.
            settings.UserMappingItems.ForEach(m => m.IsMapped = true);
            return settings;
        }
    }

    [Serializable]
    public class UserMapping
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

        /// <summary>
        /// A free-form string; nothing in this class limits its values.
        /// </summary>
        [XmlAttribute]
        public string Type
        {
            get;
            set;
        }

        /// <summary>True for a user of the mapped list, false for an unresolved one.</summary>
        [XmlIgnore]
        public bool IsMapped { get; set; }

    }
}
