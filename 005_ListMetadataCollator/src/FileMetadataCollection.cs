/*
 * Holds a list of FileMetadata entries and moves it to and from XML through
 * XmlSerializationManager. CreateInstance either starts empty or loads an existing file. Save and
 * SaveAsync write the same shape, so a file written by either can be read back by a later
 * CreateInstance call with IsFirst false.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;
using ListMetadataCollator.Model;
using Pelvera.DocKIT.Core;

namespace ListMetadataCollator
{
    public class FileMetadataCollection
    {

        /// <summary>
        /// Serialized as a MetadataCollection element with one Metadata child per entry.
        /// </summary>
        [XmlArray("MetadataCollection")]
        [XmlArrayItem("Metadata")]
        public List<FileMetadata> MetadataCollection = new List<FileMetadata>();

        /// <summary>
        /// When IsFirst is true, path is ignored and a new empty collection is returned. Otherwise
        /// the file at path is deserialized.
        /// </summary>
        public static FileMetadataCollection CreateInstance(bool IsFirst, string path)
        {
            if (!IsFirst)
            {
                return XmlSerializationManager<FileMetadataCollection>.Deserialize(path);
            }
            else { return new FileMetadataCollection(); }
        }
        public async Task<bool> SaveAsync(string path)
        {
            await XmlSerializationManager<FileMetadataCollection>.SerializeAsync(this, path);
            // The returned value is always true once the await finishes, so it only signals
            // completion.
            return true;
        }

        public void Save(string path)
        {
            XmlSerializationManager<FileMetadataCollection>.Serialize(this, path);
        }

    }
    [System.Serializable]
    [XmlType("FileMetadata")]
    public class FileMetadata
    {
        /// <summary>
        /// All four fields are written as attributes on the Metadata element rather than as child
        /// elements.
        /// </summary>
        [XmlAttribute]
        public string _UIVersionLabel;
        [XmlAttribute]
        public string _FieldName;
        [XmlAttribute]
        public string _FieldValue;
        [XmlAttribute]
        public string _ModifiedValue;
    }
}
