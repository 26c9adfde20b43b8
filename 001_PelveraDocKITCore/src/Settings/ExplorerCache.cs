/*
 * Keeps a cache of list locations and persists it as XML through the shared generic XML
 * serialization helper. Each SourceCache entry stores a list URL and ID, a web URL and ID, and a
 * target item ID as attributes of a ListCache element. LoadAsync builds a new instance from a
 * file, SaveAsync writes the current instance to a file, and DeleteFile removes a saved file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [XmlType("ExplorerCache", Namespace = "http://schemas.pelvera.example/dockit365/ExplorerCache/")]
    [Serializable]
    public class ExplorerCache
    {
        [XmlArray("Lists")]
        [XmlArrayItem("ListCache")]
        public List<SourceCache> Lists = new List<SourceCache>();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<ExplorerCache>.SerializeAsync(this, filePath);
        }

        public static Task<ExplorerCache> LoadAsync(string filePath)
        {
            return XmlSerializationManager<ExplorerCache>.DeserializeAsync(filePath);
        }

        public void DeleteFile(string filePath)
        {
            // Does nothing when the file is absent, so it can be called before any save. It
            // removes only the file and leaves the Lists held in memory unchanged.
            if (File.Exists(filePath))
            {
                File.Delete(filePath);
            }
        }
    }

    [Serializable]
    public class SourceCache
    {
        [XmlAttribute]
        public string Url { get; set; }

        [XmlAttribute]
        public string ID { get; set; }

        [XmlAttribute]
        public string WebUrl { get; set; }

        [XmlAttribute]
        public string WebID { get; set; }

        [XmlAttribute]
        public string TargetItemID { get; set; }
    }
}
