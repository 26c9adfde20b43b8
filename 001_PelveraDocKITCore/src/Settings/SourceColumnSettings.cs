/*
 * Holds one XML flag, MigrateColumns, which stays on unless the element turns it off.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("SourceColumnSettings")]
    public class SourceColumnSettings
    {
        [XmlElement("MigrateColumns")]
        public bool MigrateColumns = true;
    }
}
