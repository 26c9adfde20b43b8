/*
 * Keeps application-wide settings in one XML file under Product.SettingsFolderPath, named by the
 * GENERAL_SETTINGS constant. The constructor fills in defaults, so a missing or unreadable file
 * still yields a usable instance. Save and SaveAsync create the settings folder before writing.
 * Load and LoadAsync return a default instance when the file is absent or reading it throws.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("GeneralSettings", Namespace = "http://schemas.pelvera.com/dockit365/generalsettings/")]
    public partial class GeneralSettings
    {
        /// <summary>
        /// Every fallback in Load and LoadAsync returns an instance built here, so these values are
        /// what callers get when there is no file.
        /// </summary>
        public GeneralSettings()
        {
            //Default settings
            VerboseLoggingEnabled = false;
            ListenerHubPortNumber = 5060;
            ServerRenderingFileExtensions = new List<string>()
            {
                ".docx",
                ".docm",
                ".dotm",
                ".dotx",
                ".xlsx",
                ".xlsm",
                ".pptx",
                ".pptm"
            };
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

        [XmlArray("ServerRenderingFileExtensions")]
        [XmlArrayItem("FileExtension")]
        public List<string> ServerRenderingFileExtensions
        {
            get;
            set;
        }


        private static string GeneralSettingsFilePath
        {
            get { return Path.Combine(Product.SettingsFolderPath, GENERAL_SETTINGS); }
        }

        public void Save()
        {
            // The folder must exist before the file is written; without this step, the first save
            // on a fresh machine would fail on the missing directory.
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);
            }
            XmlSerializationManager<GeneralSettings>.Serialize(this, GeneralSettingsFilePath);
        }

        public Task SaveAsync()
        {
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);
            }
            return XmlSerializationManager<GeneralSettings>.SerializeAsync(this, GeneralSettingsFilePath);
        }

        /// <summary>
        /// Any exception while checking or reading the file is swallowed and defaults are returned,
        /// so a corrupt file quietly gives way to defaults and is overwritten by them if the
        /// instance is later saved.
        /// </summary>
        public static GeneralSettings Load()
        {
            try
            {
                if (File.Exists(GeneralSettingsFilePath))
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
            return new GeneralSettings();
        }


        /// <summary>
        /// The try covers only the existence check and the call that starts the read; an error
        /// carried by the returned task reaches the awaiting caller, not this catch.
        /// </summary>
        public static Task<GeneralSettings> LoadAsync()
        {
            try
            {
                if (File.Exists(GeneralSettingsFilePath))
                {
                    return XmlSerializationManager<GeneralSettings>.DeserializeAsync(GeneralSettingsFilePath);
                }
                else
                {
                    return Task.FromResult<GeneralSettings>(new GeneralSettings());
                }
            }
            catch
            {

            }
            return Task.FromResult<GeneralSettings>(new GeneralSettings());
        }

        public static bool DoesGeneralSettingsFileExist()
        {
            return File.Exists(GeneralSettingsFilePath);
        }
    }
}
