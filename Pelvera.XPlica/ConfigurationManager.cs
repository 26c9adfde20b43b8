using System.IO;
using System.Xml.Serialization;

namespace Pelvera.XPlica
{
    /// <summary>The product configuration, kept in the common data folder.</summary>
    public static class ConfigurationManager
    {
        static ProductConfiguration _productConfig;

        static string ConfigFilePath
        {
            get { return Path.Combine(TaskManagerBase.CommonAppDataPath, "ProductConfig.xml"); }
        }

        public static ProductConfiguration ProductConfig
        {
            get
            {
                if (_productConfig == null) { Load(); }
                return _productConfig;
            }
        }

        public static void Serialize()
        {
            Directory.CreateDirectory(TaskManagerBase.CommonAppDataPath);
            using (var stream = File.Create(ConfigFilePath))
            {
                new XmlSerializer(typeof(ProductConfiguration)).Serialize(stream, ProductConfig);
            }
        }

        internal static void Load()
        {
            if (!File.Exists(ConfigFilePath))
            {
                _productConfig = new ProductConfiguration();
                return;
            }
            using (var stream = File.OpenRead(ConfigFilePath))
            {
                _productConfig = (ProductConfiguration)new XmlSerializer(typeof(ProductConfiguration)).Deserialize(stream);
            }
        }
    }

    public class ProductConfiguration
    {
        /// <summary>The user data folder; empty means the default below the common data folder.</summary>
        public string CommonUserDataPath { get; set; }
    }
}
