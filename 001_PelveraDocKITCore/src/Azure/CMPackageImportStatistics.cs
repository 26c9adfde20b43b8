/*
 * A flat record of import statistics with every value held as text. SaveAsync writes it as XML to
 * the exact file path it is given.
 */
using System;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public class CMPackageImportStatistics
    {
        /// <summary>
        /// Each property is a string, so values are stored exactly as the caller formatted them and
        /// nothing is parsed or checked here.
        /// </summary>
        [XmlElement]
        public String Project { get; set; }

        [XmlElement]
        public String StartTime { get; set; }

        [XmlElement]
        public String CorrelationId { get; set; }

        [XmlElement]
        public String ObjectsProcessed { get; set; }

        [XmlElement]
        public String BytesImported { get; set; }

        [XmlElement]
        public String BytesPerSecond { get; set; }

        [XmlElement]
        public String Warnings { get; set; }

        [XmlElement]
        public String Errors { get; set; }

        [XmlElement]
        public String Duration { get; set; }

        [XmlElement]
        public String EndTime { get; set; }

        public Task SaveAsync(String filePath)
        {
            return XmlSerializationManager<CMPackageImportStatistics>.SerializeAsync(this, filePath);
        }
    }
}
