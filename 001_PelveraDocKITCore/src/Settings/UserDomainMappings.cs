/*
 * Holds pairs of source and target user IDs and login names, saved and loaded as XML at a
 * caller-supplied path. The synchronous and asynchronous loads share the same format.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("UserDomainMappings", Namespace = "http://schemas.pelvera.com/dockit365/userdomainmappings/")]
    public class UserDomainMappings
    {
        /// <summary>
        /// Nothing here removes duplicates or indexes the entries; lookups by source ID or login
        /// name are left to callers.
        /// </summary>
        [XmlArray("UserDomainMappings")]
        [XmlArrayItem("UserDomainMapping")]
        public List<UserDomainMapping> userMappings = new List<UserDomainMapping>();
        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<UserDomainMappings>.SerializeAsync(this, filePath);
        }

        public static Task<UserDomainMappings> LoadAsync(string filePath)
        {
            return XmlSerializationManager<UserDomainMappings>.DeserializeAsync(filePath);
        }

        /// <summary>
        /// Neither load checks the path or catches errors, so failures reach the caller.
        /// </summary>
        public static UserDomainMappings Load(string filePath)
        {
            return XmlSerializationManager<UserDomainMappings>.Deserialize(filePath);
        }
    }

    [Serializable]
    public class UserDomainMapping
    {
        [XmlAttribute]
        public string SourceUserID
        {
            get;
            set;
        }

        [XmlAttribute]
        public string TargetUserID
        {
            get;
            set;
        }

        [XmlAttribute]
        public string SourceLoginName
        {
            get;
            set;
        }

        [XmlAttribute]
        public string TargetLoginName
        {
            get;
            set;
        }
     
    }
}
