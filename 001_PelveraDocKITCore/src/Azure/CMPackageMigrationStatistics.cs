/*
 * A typed record of migration totals, with long counts and DateTime start and end times, that
 * SaveAsync writes as XML to the given file path.
 */
using System;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public class CMPackageMigrationStatistics
    {
        [XmlElement]
        public string Project { get; set; }

        /// <summary>
        /// XmlSerializer writes DateTime values in the xs:dateTime text format.
        /// </summary>
        [XmlElement]
        public DateTime StartTime { get; set; }

        [XmlElement]
        public DateTime EndTime { get; set; }

        [XmlElement]
        public long TotalItems { get; set; }

        [XmlElement]
        public long TotalFiles { get; set; }

        [XmlElement]
        public long TotalListItems { get; set; }

        [XmlElement]
        public long TotalErrors { get; set; }

        [XmlElement]
        public long TotalWarnings { get; set; }

        [XmlElement]
        public long TotalFolders { get; set; }

        [XmlElement]
        public long TotalBytesProcessed { get; set; }
        /// <summary>
        /// Unlike the savers that work per index, this creates no directory; filePath is passed
        /// straight through to the serializer.
        /// </summary>
        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<CMPackageMigrationStatistics>.SerializeAsync(this, filePath);
        }
    }

}
