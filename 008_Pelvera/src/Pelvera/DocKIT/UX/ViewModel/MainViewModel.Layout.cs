using System.IO;
using Pelvera.DocKIT.Core;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>Puts the open project, with the suffix given, into the page's trail.</summary>
        private void AddBreadCrumbItems(string name, string suffix)
        {
            AddMenuToContentLeftUserDefinedMenu(name + suffix);
        }

        /// <summary>Notes whether the open project has a column mapping that gives its files metadata.</summary>
        private void CheckForMdAdapters()
        {
            IsMetadataColumns = _settings != null
                && File.Exists(Path.Combine(Product.ProjectsFolderPath, _settings.Name, Product.FileSystemMigration_ColumnMappingSettings));
        }
    }
}
