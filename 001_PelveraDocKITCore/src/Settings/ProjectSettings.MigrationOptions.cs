using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    public partial class ProjectSettings
    {
        /// <summary>How a batch job creates, merges or replaces the sites it migrates.</summary>
        [XmlElement("SiteMigrationOption")]
        public SiteMigrationOptions SiteMigrationOption = new SiteMigrationOptions();

        /// <summary>How a batch job treats lists that already exist at the destination.</summary>
        [XmlElement("ListMigrationOption")]
        public ListMigrationOptions ListMigrationOption = new ListMigrationOptions();
    }
}
