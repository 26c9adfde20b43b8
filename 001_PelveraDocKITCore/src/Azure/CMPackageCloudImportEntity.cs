using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>One entry of a batch file: a source to migrate and where it goes.</summary>
    public class CMPackageCloudImportEntity
    {
        /// <summary>The entity's place in the batch file, from 0.</summary>
        public int SourceIndex { get; set; }

        public string SourcePath { get; set; }

        public string TargetPath { get; set; }

        public string SourceItemType { get; set; }

        public SiteMigrationOptions SiteOptions { get; set; } = new SiteMigrationOptions();

        public ListMigrationOptions ListOptions { get; set; } = new ListMigrationOptions();
    }

    /// <summary>The metadata row a metadata file gives for the item being read.</summary>
    public class CMPackageCloudImportMetaDataEntity
    {
    }
}
