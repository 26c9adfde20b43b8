using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Stats
{
    /// <summary>
    /// Encapsulate the Product Statistics. 
    /// </summary>
    [Serializable()]
    [XmlType("ProductStatistics", Namespace = "http://schemas.pelvera.com/dockit365/productstatistics/")]
    public class ProductStatistics
    {
        /// <summary>
        /// XmlSerializer needs this public parameterless constructor. Elements missing from an
        /// older file keep the defaults set here.
        /// </summary>
        public ProductStatistics()
        {
            TotalBytesAllowed = 0;
            TotalBytesConsumed = 0;
            TotalBytesTransferred = 0;
            // Set to the current time on construction. When the file contains an InstalledDate
            // element, deserialization overwrites it.
            InstalledDate = DateTime.Now;
            TotalFiles = 0;
            TotalFolders = 0;
        }

        /// <summary>
        /// Gets or sets the bytes consumed.
        /// </summary>
        /// <value>The total bytes consumed.</value>
        [XmlElement]
        public long TotalBytesConsumed { get; set; }

        /// <summary>
        /// Gets or sets the bytes allowed.
        /// </summary>
        /// <value>The total bytes allowed.</value>
        [XmlElement]
        public long TotalBytesAllowed { get; set; }

        /// <summary>
        /// Gets or sets the bytes transferred.
        /// </summary>
        /// <value>The total bytes transferred.</value>
        [XmlElement]
        public long TotalBytesTransferred { get; set; }

        /// <summary>
        /// Gets or sets the installed date.
        /// </summary>
        /// <value>The installed date.</value>
        [XmlElement]
        public DateTime InstalledDate { get; set; }

        /// <summary>
        /// Gets or sets the files migrated till now
        /// </summary>
        /// <value>The total files.</value>
        [XmlElement]
        public long TotalFiles { get; set; }

        /// <summary>
        /// Gets or sets the folders migrated till now
        /// </summary>
        /// <value>The total folders.</value>
        [XmlElement]
        public long TotalFolders { get; set; }
    }
}
