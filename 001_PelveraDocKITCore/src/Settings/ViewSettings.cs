/*
 * Holds one XML flag, MigrateViews, which is on by default.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("ViewSettings")]
    public class ViewSettings
    {
        [XmlElement("MigrateViews")]
        public bool MigrateViews = true;
    }
}
