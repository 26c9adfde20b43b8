/*
 * Stores the product configuration, which here is only the common user data folder path, in an XML
 * file and reads it back. ProductConfigurationManager starts from a default configuration and
 * fixes the file location. It exposes the live configuration object, which Load or LoadAsync
 * replace from the file and Save or SaveAsync write back. A missing file or a failed load leaves a
 * default configuration in place.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using System.Threading.Tasks;

using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core
{
    [Serializable]
    [XmlRoot]
    public class ProductConfiguration
    {
        /// <summary>
        /// The default data folder is the settings folder name under the machine's shared Documents
        /// folder; it stays in effect whenever no stored value replaces it.
        /// </summary>
        public ProductConfiguration()
        {
            CommonUserDataFolderPath = Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments),
                UILiterals.FolderName_Settings
                );
        }

        [XmlElement("CommonUserDataFolderPath")]
        public string CommonUserDataFolderPath { get; set; }
    }

    public class ProductConfigurationManager
    {
        /// <summary>
        /// Starts as a default instance; Load and LoadAsync replace the whole object instead of
        /// editing it, so references taken from Configuration earlier keep pointing at the old
        /// instance.
        /// </summary>
        private ProductConfiguration config;
        private readonly string productConfigurationFilePath;

        public ProductConfigurationManager()
        {
            config = new ProductConfiguration();
            // The file location is fixed here from Product.CommonApplicationDataFolderPath, so
            // later changes to that path do not move the file this manager reads and writes.
            productConfigurationFilePath = Path.Combine(Product.CommonApplicationDataFolderPath, UILiterals.FileName_ApplicationSettings);
        }

        public bool DoesConfigurationFileExist()
        {
            return File.Exists(productConfigurationFilePath);
        }

        /// <summary>
        /// Writes whatever Configuration holds right now, which is the default instance if Load was
        /// never called.
        /// </summary>
        public void Save()
        {
            XmlSerializationManager<ProductConfiguration>.Serialize(config, productConfigurationFilePath);
        }

        /// <summary>
        /// Works like Save but returns the serializer's task; the caller must await it to see
        /// completion or errors.
        /// </summary>
        public Task SaveAsync()
        {
            return XmlSerializationManager<ProductConfiguration>.SerializeAsync(config, productConfigurationFilePath);
        }

        /// <summary>
        /// Returns false only when reading fails; a missing file counts as success with defaults,
        /// so DoesConfigurationFileExist is the way to tell defaults from a loaded file. A failure
        /// also resets to defaults and logs the file path with the exception message.
        /// </summary>
        public bool Load()
        {
            bool status = true;
            try
            {
                if (File.Exists(productConfigurationFilePath))
                {
                    // Deserialize the content of the configuration file
                    config = XmlSerializationManager<ProductConfiguration>.Deserialize(productConfigurationFilePath);
                }
                else
                {
                    // Initialize a new configuration
                    config = new ProductConfiguration();
                }
            }
            catch (Exception exception)
            {
                // Set the indicator to false
                status = false;
                // Initialize a new configuration
                config = new ProductConfiguration();
                // Write to the log
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LogManagement, UILiterals.Error_FailedToLoadProductConfiguration, productConfigurationFilePath, exception.Message);
            }
            return status;
        }

        /// <summary>
        /// Asynchronous form of Load with the same three outcomes; ConfigureAwait(false) lets the
        /// rest run off the caller's synchronization context, so code after the await must not
        /// touch UI objects.
        /// </summary>
        public async Task<bool> LoadAsync()
        {
            bool status = true;
            try
            {
                if (File.Exists(productConfigurationFilePath))
                {
                    // Deserialize the content of the configuration file
                    config = await XmlSerializationManager<ProductConfiguration>.DeserializeAsync(productConfigurationFilePath).ConfigureAwait(false);
                }
                else
                {
                    // Initialize a new configuration
                    config = new ProductConfiguration();
                }
            }
            catch (Exception exception)
            {
                // Set the indicator to false
                status = false;
                // Initialize a new configuration
                config = new ProductConfiguration();
                // Write to the log
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LogManagement, UILiterals.Error_FailedToLoadProductSettings, productConfigurationFilePath, exception.Message);
            }
            return status;
        }

        /// <summary>
        /// Returns the live object, so edits made through it are persisted by the next Save; there
        /// is no setter, but its properties can still be set in an object initializer, as the
        /// license manager does.
        /// </summary>
        public ProductConfiguration Configuration
        {
            get { return config; }
        }
    }
}
