/*
 * Holds a list of source-to-target string pairs and saves or loads the whole set as one XML
 * document through the shared generic XML serialization helper. The XmlType attribute gives the
 * root type its name and namespace. Each pair is written as a Domain element inside a Domains
 * element, with Source and Target stored as attributes.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [XmlType("DomainMappingSettings", Namespace = "http://schemas.pelvera.example/dockit365/DomainMappingSettings/")]
    [Serializable]
    public class DomainMappingSettings
    {
        [XmlArray("Domains")]
        [XmlArrayItem("Domain")]
        public List<DomainMapping> DomainItems = new List<DomainMapping>();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<DomainMappingSettings>.SerializeAsync(this, filePath);
        }

        public static Task<DomainMappingSettings> LoadAsync(string filePath)
        {
            return XmlSerializationManager<DomainMappingSettings>.DeserializeAsync(filePath);
        }
    }

    [Serializable]
    public class DomainMapping
    {
        [XmlAttribute]
        public string Source { get; set; }

        [XmlAttribute]
        public string Target { get; set; }
    }
}
