/*
 * Records the source paths of one job index, each with its IV, and writes them as XML. The file
 * name comes from formatting ata.lyr() with the index, and the file is placed directly in the
 * given folder, not in a subfolder for the index.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    [XmlType("EncryptedStorageVectors", Namespace = "http://schemas.product.example/dockit365/encryptedstoragevectors/")]
    public class CMPackageEncryptedStorageVectors
    {
        /// <summary>
        /// A public field, so unlike AzureImportLog's private index it is written to the XML and
        /// survives a round trip.
        /// </summary>
        public int JobIndex;

        [XmlArray("StorageVectors")]
        [XmlArrayItem("EncryptedVector")]
        public List<EncryptionVector> EncryptionVectors = new List<EncryptionVector>();

        public CMPackageEncryptedStorageVectors()
        {
        }

        public CMPackageEncryptedStorageVectors(int index)
        {
            JobIndex = index;
        }

        public Task SaveAsync(string path)
        {
            var fileName = string.Format(Pelvera.DocKIT.UX.View.ata.lyr(), (object)JobIndex);

            var vectorFilePath = Path.Combine(path, fileName);

            // The folder is created first so the file has a directory to be written into.
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }
            return XmlSerializationManager<CMPackageEncryptedStorageVectors>.SerializeAsync(this, vectorFilePath);
        }
    }

    [Serializable]
    public class EncryptionVector
    {
        /// <summary>
        /// Both values are written as attributes on each EncryptedVector element, not as child
        /// elements.
        /// </summary>
        [XmlAttribute]
        public string SourcePath { get; set; }

        [XmlAttribute]
        public string IV { get; set; }
    }
}
