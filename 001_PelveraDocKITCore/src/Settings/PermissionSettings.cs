/*
 * XML-serializable permission options; migrating permissions and mapping them to equivalents both
 * default to on.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("PermissionSettings")]
    public class PermissionSettings
    {
        [XmlElement("MigratePermissions")]
        public bool MigratePermissions = true;

        [XmlElement("MapEquivalentPermissions")]
        public bool MapEquivalentPermissions = true;
    }
}
