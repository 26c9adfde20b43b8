/*
 * Holds the planner's general settings and keeps them as one XML file in the product settings
 * folder. Load and LoadAsync return a new default instance when the file is missing or reading it
 * throws, so callers always get an object back. Save and SaveAsync create the folder when needed
 * and then write the whole object.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;
using System.Threading.Tasks;
using Pelvera.Dockit.Planner.Core.Utilities;
using Product = Pelvera.DocKIT.Core.Product;

namespace Pelvera.Dockit.Planner.Core.Settings
{
    [XmlType("GeneralSettings", Namespace = "http://schemas.pelvera.example/dockit365/generalsettings/")]
    [Serializable]
    public class GeneralSettings
    {
        /// <summary>
        /// Defaults set here stay in effect for any element the file leaves out, and they are the
        /// whole result when no file exists or loading fails.
        /// </summary>
        public GeneralSettings()
        {
            VerboseLoggingEnabled = false;
            ListenerHubPortNumber = 5050;
            // An array, unlike a list, is replaced by the file's own when it has one.
            ServerRenderingFileExtensions = new[] { ".doc", ".docx", ".ppt", ".pptx", ".vsd" };
        }

        [XmlElement]
        public bool VerboseLoggingEnabled
        {
            get;
            set;
        }

        [XmlElement]
        public int ListenerHubPortNumber
        {
            get;
            set;
        }
      
        [XmlArray("ServerRenderingFileExtensions"), XmlArrayItem("FileExtension")]
        public string[] ServerRenderingFileExtensions
        {
            get;
            set;
        }
        /// <summary>
        /// Recomputed on each access from Product.SettingsFolderPath, so each save or load uses the
        /// folder path current at that moment.
        /// </summary>
        private static string GeneralSettingsFilePath
        {
            get { return Path.Combine(Product.SettingsFolderPath, "GeneralSettings.xml"); }
        }
        
        public void Save()
        {
            // The folder is created before the write so the file has somewhere to go; an existing
            // folder is left alone.
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);

            }
            XmlSerializationManager<GeneralSettings>.Serialize(this, GeneralSettingsFilePath);
        }
        public Task SaveAsync()
        {
            // Folder creation runs synchronously on the calling thread before the write task is
            // returned, so an error from it throws directly rather than through the task.
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);

            }
            return XmlSerializationManager<GeneralSettings>.SerializeAsync(this, GeneralSettingsFilePath);
        }
        public static GeneralSettings Load()
        {
            //Default Config
            try
            {
                if (System.IO.File.Exists(GeneralSettingsFilePath))
                {
                    return XmlSerializationManager<GeneralSettings>.Deserialize(GeneralSettingsFilePath);
                }
                else
                {
                    return new GeneralSettings();
                }
            }
            catch
            {

            }
            // Reached only when the existence check or deserialization throws; the error is
            // dropped and defaults are returned instead.
            return new GeneralSettings();
        }
        public static Task<GeneralSettings> LoadAsync()
        {
            //Default Config
            try
            {
                if (System.IO.File.Exists(GeneralSettingsFilePath))
                {
                    // The try only covers exceptions thrown before this task is returned; a
                    // failure inside the returned task reaches whoever awaits it and does not fall
                    // back to defaults.
                    return XmlSerializationManager<GeneralSettings>.DeserializeAsync(GeneralSettingsFilePath);
                }
                else
                {
                    return Task.FromResult(new GeneralSettings());
                }
            }
            catch
            {

            }
            return Task.FromResult(new GeneralSettings());
            
        }
        /// <summary>
        /// Load gives back an instance whether or not the file is there, so this check is how a
        /// caller tells saved settings from defaults.
        /// </summary>
        public static bool DoesGeneralSettingsFileExist()
        {
            return File.Exists(GeneralSettingsFilePath);
        }
    }
}
