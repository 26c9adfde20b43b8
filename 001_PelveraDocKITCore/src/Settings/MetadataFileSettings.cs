/*
 * XML-serializable settings for a metadata file: its path, sheet name, chosen columns, date and
 * time formats and fill-in append option. DateTimeFormat combines the two format strings once and
 * caches the result.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Settings
{
    [XmlType("MetadataFileSettings")]
    public class MetadataFileSettings
    {
        [XmlArray("SelectedColumns")]
        [XmlArrayItem("SelectedColumn")]
        public List<string> SelectedColumns = new List<string>();
        /// <summary>
        /// Computed only on the first read of DateTimeFormat, so later changes to DateFormat or
        /// TimeFormat are not reflected.
        /// </summary>
        private readonly Lazy<string> valReadOnlyDateTimeFormat;

        public MetadataFileSettings()
        {
            FillInFieldAppendOption = FillInFieldAppendType.UseSharePointDefault;

            #region MetadataFileSettings

            this.valReadOnlyDateTimeFormat = new Lazy<string>(() =>
            {
                string date = this.DateFormat == null ? string.Empty : this.DateFormat.Trim();
                string time = this.TimeFormat == null ? string.Empty : this.TimeFormat.Trim();

                // Null formats count as empty and both are trimmed. A date equal, ignoring case,
                // to the first marker gives empty; otherwise a time equal to the second marker
                // gives the date alone; otherwise both fill the format string and the result is
                // trimmed.
                return date.Equals(ata.µЄ(), StringComparison.InvariantCultureIgnoreCase) ? string.Empty : (time.Equals(ata.µЅ(), StringComparison.InvariantCultureIgnoreCase) ? date : string.Format(ata.lzt(), date, time).Trim());
            });

            #endregion MetadataFileSettings
        }

        [XmlElement("Path")]
        public string FilePath { get; set; }

        [XmlIgnore]
        public string FileName
        {
            get
            {
                // Rebuilt from FilePath on every read and never serialized.
                return new FileSystemInfoCache(this.FilePath, FileAttributes.Normal).Name;
            }
        }

        [XmlElement("SheetName")]
        public string SheetName { get; set; }

        [XmlElement("DateFormat")]
        public string DateFormat { get; set; }

        [XmlElement("TimeFormat")]
        public string TimeFormat { get; set; }

        [XmlElement("FillInFieldAppendOption")]
        public FillInFieldAppendType FillInFieldAppendOption { get; set; }

        [XmlIgnore]
        public string DateTimeFormat
        {
            get
            {
                return this.valReadOnlyDateTimeFormat.Value;
            }
        }
    }
}
