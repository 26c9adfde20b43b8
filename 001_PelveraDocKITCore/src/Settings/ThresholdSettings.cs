/*
 * XML-serializable limits for uploads and package building, with defaults set in the constructor.
 * The two minimum eligibility values are not serialized, so they keep their defaults after
 * loading.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("ThresholdSettings")]
    public class ThresholdSettings
    {
        public ThresholdSettings()
        {
            MaxConcurrentFileUploadCount = 4;
            // Percentage of MaxDegreeOfParallelism that ParallelOperationThreadCount uses.
            MaxBandwidthUsageInPercentage = 100;
            MaxBlobPerPackage = 2000;
            MaxSizePerPackageInBytes = 0x100000000; //4 GB
            MinEligibleBlobPerPackage = 500;
            MinEligibleSizePerPackageInBytes = 0x40000000; // 1 GB
            PrepareNextPackageDuringMigration = true;
            SupportsPauseAndResume = true;
        }

        [XmlElement]
        public int MaxConcurrentFileUploadCount { get; set; }

        [XmlElement]
        public int MaxBandwidthUsageInPercentage { get; set; }

        [XmlIgnore]
        public int ParallelOperationThreadCount
        {
            get
            {
                // Integer math on a base of 32: 100% gives 32, 50% gives 16, and 3% gives 96/100 =
                // 0, which falls back to 2.
                int value = MaxBandwidthUsageInPercentage * MaxDegreeOfParallelism / 100;

                return value <= 0 ? 2 : value;
            }
        }

        [XmlElement]
        public bool PrepareNextPackageDuringMigration { get; set; }

        [XmlElement]
        public int MaxBlobPerPackage { get; set; }

        [XmlElement]
        public long MaxSizePerPackageInBytes { get; set; }

        [XmlIgnore]
        public int MinEligibleBlobPerPackage { get; set; }

        [XmlIgnore]
        public long MinEligibleSizePerPackageInBytes { get; set; }

        /// <summary>
        /// Static, so it is not serialized and is the same for every instance.
        /// </summary>
        [XmlIgnore]
        public static int MaxDegreeOfParallelism
        {
            get
            {
                return 32;
            }
        }

        [XmlElement]
        public bool SupportsPauseAndResume { get; set; }
    }
}
