/*
 * A mutable record of one file or list item. It holds location and identity strings, version
 * labels, timestamps, size, flags, per-version metadata entries, and the writers that emit them.
 * It has no logic of its own. Each member is a settable field or property, so callers fill it and
 * read it directly.
 */
using System;
using System.Collections.Generic;

namespace ListMetadataCollator
{
    public class EnumerateFileInfo
    {
        public string Location { get; set; }
        public string Name { get; set; }
        public string guid { get; set; }
        public string Splititemid { get; set; }
        public string URL { get; set; }
        public string ListName { get; set; }
        public string urlProperty { get; set; }
        public string serverRelativeURL { get; set; }
        public string ListID { get; set; }
        public string WebId { get; set; }
        public string ParentWebId { get; set; }
        public string SiteName { get; set; }
        public string UIDisplayPath { get; set; }
        public string Version { get; set; }
        public string LatestFileVersionLabel { get; set; }
        public string VersionHistory { get; set; }
        public string ContentType { get; set; }
        public string SourcePath { get; set; }
        public string VersionLabel { get; set; }
        public string SiteURL { get; set; }
        public string UIVersion { get; set; }
        public string path { get; set; }
        /// <summary>
        /// Size is a long, not a string like most other members here, so callers must convert when
        /// copying it into text output.
        /// </summary>
        public long size { get; set; }
        public string ListServerRelativeUrl { get; set; }
        public string metaDataFilePath { get; set; }
        public string originalMetadataPath { get; set; }
        public List<string> fields { get; set; }
        public List<string> DisplayFields { get; set; }
        public double versionCount { get; set; }
        public bool IsUnique { get; set; }
        public bool IsFolder { get; set; }
        public bool CanListDeleteorReadOnly { get; set; }
        public string UserId { get; set; }
        public string AuthorId { get; set; }
        public string TimeLastModified { get; set; }
        public string TimeCreated { get; set; }

        public String VersionLastModified { get; set; }
        
        /// <summary>
        /// Starts empty rather than null, so FileMetadata entries can be added at once. Because it
        /// is a public field, a caller can still replace it, including with null.
        /// </summary>
        public List<FileMetadata> MetadataFileVersionCollection = new List<FileMetadata>();
        
        /// <summary>
        /// A plain field with no initializer, so it is false until a caller sets it.
        /// </summary>
        public bool isLatestVersionDownloaded;
        /// <summary>
        /// Starts as an empty string-to-string map. Adding a key that already exists with Add
        /// throws, while the indexer overwrites it.
        /// </summary>
        public Dictionary<string, string> versionDownloadedCount = new Dictionary<string, string>();

        /// <summary>
        /// Internal and never assigned in this class, so both writers stay null until code in this
        /// assembly sets them.
        /// </summary>
        internal XlsxFileWriter xlsxFileWriter { get; set; }
        internal CsvFileWriter csvFileWriter { get; set; }

    }

}
