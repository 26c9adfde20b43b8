/*
 * Defines three XML-serializable record types: site-level and list-level migration counters, each
 * written to a file through the generic XmlSerializationManager, and an audit entry that
 * serializes itself to an XML string. Every public property is marked as an XML element, so each
 * becomes a child element named after it.
 */
using System;
using System.Xml.Serialization;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public class SiteMigrationStatistics
    {
        [XmlElement]
        public string Project { get; set; }

        [XmlElement]
        public string Url { get; set; }

        [XmlElement]
        public DateTime StartTime { get; set; }

        [XmlElement]
        public DateTime EndTime { get; set; }

        /// <summary>
        /// Present only on the site statistics; the list statistics have no subsite or list counts.
        /// </summary>
        [XmlElement]
        public long TotalSubSites{ get; set; }

        [XmlElement]
        public long TotalItems { get; set; }

        [XmlElement]
        public long TotalLists { get; set; }

        [XmlElement]
        public long TotalFiles { get; set; }

        [XmlElement]
        public long TotalListItems { get; set; }

        [XmlElement]
        public long TotalFolders { get; set; }

        [XmlElement]
        public long TotalErrors { get; set; }

        [XmlElement]
        public long TotalWarnings { get; set; }

        [XmlElement]
        public long TotalSize { get; set; }

        /// <summary>
        /// Hands the file write to the serialization manager and returns its task unawaited, so the
        /// caller must await it to know the file has been written or to observe a failure.
        /// </summary>
        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<SiteMigrationStatistics>.SerializeAsync(this, filePath);
        }
    }

    [Serializable]
    public class ListMigrationStatistics
    {
        [XmlElement]
        public string Project { get; set; }

        [XmlElement]
        public string Url { get; set; }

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
        public long TotalFolders { get; set; }

        [XmlElement]
        public long TotalErrors { get; set; }

        [XmlElement]
        public long TotalWarnings { get; set; }

        [XmlElement]
        public long TotalSize { get; set; }

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<ListMigrationStatistics>.SerializeAsync(this, filePath);
        }
    }

    [Serializable]
    public class AuditData
    {
        [XmlElement]
        public string SourceUrl { get; set; }

        [XmlElement]
        public string TargetUrl { get; set; }

        [XmlElement]
        public string Action { get; set; }

        [XmlElement]
        public string Object { get; set; }

        [XmlElement]
        public string Status { get; set; }

        [XmlElement]
        public string Remarks { get; set; }

        /// <summary>
        /// Serializes synchronously and wraps the finished string in a completed task. The
        /// serializer is built from GetType, so a derived instance is written with its runtime
        /// type.
        /// </summary>
        public Task<string> GetXmlAsync()
        {
            using (var stringWriter = new System.IO.StringWriter())
            {
                var serializer = new System.Xml.Serialization.XmlSerializer(this.GetType());
                serializer.Serialize(stringWriter, this);
                // ToString is taken before the using block disposes the writer.
                return Task.FromResult(stringWriter.ToString());
            }
        }
    }
}
