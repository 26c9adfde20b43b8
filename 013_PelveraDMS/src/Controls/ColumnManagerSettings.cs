/*
 * Stores the chosen column lists as XML. CreateInstance or NewCreateInstance load the settings
 * from the path StoredColumnSettingsFile when that file exists, and otherwise return a fresh
 * object whose lists are empty. Save writes the current object back to the same path.
 * ColumnManagerSettings wraps one ColumnManager, and that object's four string lists are
 * serialized as separately named XML arrays.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pelvera.DocKIT.Core;

namespace Pelvera.DMS.Controls
{
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute("ColumnManagerSettings",
        Namespace = "http://schemas.pelvera.com/Dockit2010/columnmanagersettings/")]
    public class ColumnManagerSettings : ColumnManagerBase
    {
        /// <summary>
        /// Initialized here so a newly constructed settings object already holds a ColumnManager
        /// with four empty, non-null lists.
        /// </summary>
        [System.Xml.Serialization.XmlElement]
        public ColumnManager ColumnManager = new ColumnManager();

        /// <summary>
        /// XmlSerializer needs a public parameterless constructor to rebuild this type when
        /// deserializing.
        /// </summary>
        public ColumnManagerSettings()
        {
        }

        public static ColumnManagerSettings CreateInstance()
        {
            // A missing file is not treated as an error: the caller gets defaults, and no file
            // exists on disk until Save is called.
            if (System.IO.File.Exists(StoredColumnSettingsFile))
            {
                return XmlSerializationManager<ColumnManagerSettings>.Deserialize(StoredColumnSettingsFile);
            }

            return new ColumnManagerSettings();
        }

        /// <summary>
        /// Does the same lookup as CreateInstance, but as an instance method; it returns a separate
        /// object and leaves this instance unchanged.
        /// </summary>
        public ColumnManagerSettings NewCreateInstance()
        {
            if (System.IO.File.Exists(StoredColumnSettingsFile))
            {
                return XmlSerializationManager<ColumnManagerSettings>.Deserialize(StoredColumnSettingsFile);
            }

            return new ColumnManagerSettings();
        }

        /// <summary>
        /// Writes to the same path that CreateInstance reads, so a later CreateInstance returns
        /// what was saved here.
        /// </summary>
        public void Save()
        {
            XmlSerializationManager<ColumnManagerSettings>.Serialize(this, StoredColumnSettingsFile);
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute("ColumnManager",
        Namespace = "http://schemas.pelvera.com/Dockit2010/columnmanager/")]
    public class ColumnManager
    {
        /// <summary>
        /// The XmlArray and XmlArrayItem names decide the element names in the stored file, so
        /// changing them stops existing files from filling this list.
        /// </summary>
        [System.Xml.Serialization.XmlArray("StoredColumns"),
        System.Xml.Serialization.XmlArrayItem("SharePointColumns")]
        public List<string> Columns = new List<string>();

        [System.Xml.Serialization.XmlArray("StoredMetadataColumns"),
        System.Xml.Serialization.XmlArrayItem("MetadataColumns")]
        public List<string> MetadataColumns = new List<string>();

        [System.Xml.Serialization.XmlArray("StoredFileProperties"),
        System.Xml.Serialization.XmlArrayItem("FileProperty")]
        public List<string> FilePropertyColumns = new List<string>();

        [System.Xml.Serialization.XmlArray("StoredFunctions"),
        System.Xml.Serialization.XmlArrayItem("Functions")]
        public List<string> FunctionColumns = new List<string>();
    }
}
