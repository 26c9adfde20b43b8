namespace Dockit365.Split.DataFile
{
    /// <summary>A job's lookup (metadata) data file, as the version status page reads it.</summary>
    public class LookupDataFile
    {
        /// <summary>The content file the lookup describes.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public DataFileInformation ContentTable { get; } = new DataFileInformation();
    }

    /// <summary>A data file of a job.</summary>
    public class DataFileInformation
    {
    }
}
