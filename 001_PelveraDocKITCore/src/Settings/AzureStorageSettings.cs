/*
 * Azure storage options kept as XML in a file under Product.SettingsFolderPath, with save and load
 * helpers. Encrypted blobs are always on while free storage is selected; otherwise they follow the
 * last value assigned to UseEncryptedBlobs.
 */
using System;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Serialization;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("AzureStorageSettings")]
    public class AzureStorageSettings
    {
        bool isEncryptedBlobUploadForced;

        public AzureStorageSettings()
        {
            UseFreeAzureStorage = true;
            UseEncryptedBlobs = true;
        }

        [XmlElement]
        public bool UseFreeAzureStorage { get; set; }

        [XmlElement]
        public bool UseEncryptedBlobs
        {
            get
            {
                // Example: with UseFreeAzureStorage true this gives true even after false is
                // assigned; with it false, the result is whatever was last assigned.
                return UseFreeAzureStorage || isEncryptedBlobUploadForced;
            }
            set
            {
                isEncryptedBlobUploadForced = value;
            }
        }

        [XmlElement]
        public string StorageName { get; set; }

        [XmlElement]
        public string AccountKey { get; set; }

        public Task SaveAsync()
        {
            #region AzureStorageSettings

            // Creates the settings folder first so the file can be written on a first save.
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);
            }

            string path = Path.Combine(Product.SettingsFolderPath, ata.µІ());

            #endregion AzureStorageSettings

            return XmlSerializationManager<AzureStorageSettings>.SerializeAsync(this, path);
        }

        public static Task<AzureStorageSettings> LoadAsync()
        {
            #region AzureStorageSettings

            string path = Path.Combine(Product.SettingsFolderPath, ata.µІ());

            #endregion AzureStorageSettings

            if (File.Exists(path))
            {
                return XmlSerializationManager<AzureStorageSettings>.DeserializeAsync(path);
            }

            // A missing file yields a completed task holding null, so callers must handle null
            // rather than an exception.
            return Task.FromResult<AzureStorageSettings>(null);
        }

        public const string AZURE_FILE_NAME = "AzureSettings.xml";
    }
}
