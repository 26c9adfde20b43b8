/*
 * Maps web time zone names to system time zone names, stored as XML in a fixed file under
 * Product.SettingsFolderPath named by TIME_ZONE_MAPPING_FILE. Save and SaveAsync create that
 * folder before writing. Load and LoadAsync read the file with no existence check or fallback, so
 * callers can consult DoesTimeZoneMappingFileExist first. GetSystemTimeZone answers lookups
 * against the loaded list.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("TimeZoneMappingSettings", Namespace = "http://schemas.pelvera.com/dockit365/timezonemapping/")]
    public partial class TimeZoneMappingSettings
    {
        private static string TimeZoneMappingFilePath
        {
            get { return Path.Combine(Product.SettingsFolderPath, TIME_ZONE_MAPPING_FILE); }
        }
        public void Save()
        {
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);
            }
            XmlSerializationManager<TimeZoneMappingSettings>.Serialize(this, TimeZoneMappingFilePath);
        }
        public Task SaveAsync()
        {
            if (!Directory.Exists(Product.SettingsFolderPath))
            {
                Directory.CreateDirectory(Product.SettingsFolderPath);
            }
            return XmlSerializationManager<TimeZoneMappingSettings>.SerializeAsync(this, TimeZoneMappingFilePath);
        }

        /// <summary>
        /// Unlike GeneralSettings.Load, nothing here catches errors, so errors from reading reach
        /// the caller.
        /// </summary>
        public static TimeZoneMappingSettings Load()
        {
            return XmlSerializationManager<TimeZoneMappingSettings>.Deserialize(TimeZoneMappingFilePath);
        }
        public static Task<TimeZoneMappingSettings> LoadAsync()
        {
            return XmlSerializationManager<TimeZoneMappingSettings>.DeserializeAsync(TimeZoneMappingFilePath);
        }
        public static bool DoesTimeZoneMappingFileExist()
        {
            return File.Exists(TimeZoneMappingFilePath);
        }

        [XmlArray("MappedTimeZones")]
        [XmlArrayItem("MappedTimeZone")]
        public List<TimeZoneMapping> TimeZoneMappings = new List<TimeZoneMapping>();
        /// <summary>
        /// Returns the SystemTimeZone of the first entry whose WebTimeZone matches, ignoring case,
        /// or an empty string when none matches. With entries (A, X) then (a, Y), a lookup of A
        /// returns X. A null argument matches an entry that has no WebTimeZone, and a matched entry
        /// with no SystemTimeZone returns null rather than empty.
        /// </summary>
        public string GetSystemTimeZone(string webTimeZone)
        {
            var item = TimeZoneMappings.FirstOrDefault(t => string.Equals(t.WebTimeZone, webTimeZone, StringComparison.InvariantCultureIgnoreCase));
            if (item == null)
            {
                return string.Empty;
            }
            return item.SystemTimeZone;
        }
    }
    [Serializable]
    public class TimeZoneMapping
    {
        [XmlAttribute]
        public string WebTimeZone
        {
            get;
            set;
        }

        [XmlAttribute]
        public string SystemTimeZone
        {
            get;
            set;
        }
    }
}
