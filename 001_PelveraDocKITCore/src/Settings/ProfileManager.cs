using System.Linq;
using System.Xml.Serialization;
using Pelvera.DocKIT.Utilities.RequestManagement;

namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Holds the authentication modes and profile names used for the source and target connections.
    /// </summary>
    [XmlType("ProfileManager")]
    public class ProfileManager
    {
        [XmlElement("SourceAuthenticationMode")]
        public SPAuthenticationMode SourceAuthenticationMode;

        [XmlElement("TargetAuthenticationMode")]
        public SPAuthenticationMode TargetAuthenticationMode;

        /// <summary>
        /// Empty string by default rather than null, so an unset profile name still serializes as
        /// an element.
        /// </summary>
        [XmlElement("SourceProfileName")]
        public string SourceProfileName = string.Empty;

        [XmlElement("TargetProfileName")]
        public string TargetProfileName = string.Empty;

        /// <summary>
        /// The source mode under its first name (Windows, Forms, Federated...), the name the planner
        /// window compares; ToString may give any other name that the value has.
        /// </summary>
        public string SourceAuthenticationModeName() => typeof(SPAuthenticationMode).GetFields().First(f => f.IsLiteral && SourceAuthenticationMode.Equals(f.GetValue(null))).Name;
    }
}
