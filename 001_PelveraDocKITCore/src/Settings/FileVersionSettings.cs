/*
 * Holds one XML flag, MigrateLatestVersion, which stays false unless the element sets it.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("VersionSettings")]
    public class FileVersionSettings
    {
        [XmlElement("MigrateLatestVersion")]
        public bool MigrateLatestVersion;
    }
}
