/*
 * Holds a column mapping as an XML-persisted object graph: a root with a list of mapped columns
 * and a nested set of default column settings, where each column is a set of string attributes.
 * SaveAsync and LoadAsync pass the whole root and a caller-chosen path to XmlSerializationManager,
 * so every list and nested object is saved and loaded together.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("ColumnMappingSettings", Namespace = "http://schemas.pelvera.com/dockit365/columnmapping/")]
    public class ColumnMappingSettings
    {
        /// <summary>
        /// Written under MappedColumns with one MappedColumn element per entry; the field name
        /// differs from the element name, so it is the element names, not the field, that fix the
        /// file format.
        /// </summary>
        [XmlArray("MappedColumns")]
        [XmlArrayItem("MappedColumn")]
        public List<ColumnSettings> FolderMetadataColumns = new List<ColumnSettings>();
        public DefaultColumnSettings DefaultColumnSettings = new DefaultColumnSettings();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<ColumnMappingSettings>.SerializeAsync(this, filePath);
        }

        public static Task<ColumnMappingSettings> LoadAsync(string filePath)
        {
            return XmlSerializationManager<ColumnMappingSettings>.DeserializeAsync(filePath);
        }
    }

    [Serializable]
    public class ColumnSettings
    {
        [XmlAttribute]
        public string SharePointColumn
        {
            get;
            set;
        }

        [XmlAttribute]
        public string Source
        {
            get;
            set;
        }

        [XmlAttribute]
        public string SourceColumn
        {
            get;
            set;
        }

        [XmlAttribute]
        public string DefaultValue
        {
            get;
            set;
        }

        [XmlAttribute]
        public string InternalName
        {
            get;
            set;
        }
    }


    [Serializable]
    [XmlType("DefaultColumnSettings", Namespace = "http://schemas.pelvera.com/dockit365/defaultmapping/")]
    public partial class DefaultColumnSettings
    {
        [XmlArray("FileColumns")]
        [XmlArrayItem("FileColumn")]
        public List<ColumnSettings> MetadataFileColumns = new List<ColumnSettings>();

        /// <summary>
        /// Excluded from the XML, so saving drops any change to it, and a loaded instance holds the
        /// three names from this initializer.
        /// </summary>
        [XmlIgnore]
        public string[] DefaultColumns = new string[] { COL_MODIFIED, COL_CREATED, COL_MODIFIED_BY };
    }
}
