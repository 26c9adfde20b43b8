/*
 * XML-serializable package generation options: a mode, a fix option and two switches.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("PackageGenerationSettings")]
    public class PackageGenerationSettings
    {
        [XmlElement]
        public PackageGenerationMode GenerationMode;

        [XmlElement]
        public PackageFixOption FixOption;

        [XmlElement]
        public bool EnableRpcFallback { get; set; }

        [XmlElement]
        public bool EnablePackageGenerator { get; set; }

        /// <summary>
        /// Turns the package generator on and RPC fallback off; deserialized elements then
        /// overwrite these values.
        /// </summary>
        public PackageGenerationSettings()
        {
            EnablePackageGenerator = true;
            EnableRpcFallback = false;
        }
    }
}
