using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    public partial class ProjectSettings
    {
        /// <summary>The kind of OneDrive or Office 365 job the new job screens started.</summary>
        [XmlAttribute]
        public JobType ODMigrationJobType;

        /// <summary>Whether the job moves one Office 365 site into another.</summary>
        [XmlAttribute]
        public bool IsOnlineToOnline;
    }
}
