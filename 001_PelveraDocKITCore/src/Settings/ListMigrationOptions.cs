/*
 * Groups the list traversal, list migration and item migration choices; it carries no XML
 * attributes.
 */
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.Settings
{
    public class ListMigrationOptions
    {
        public ListTraversalOption TraversalOption;
        public ListMigrationOption MigrationOption;
        public ItemMigrationOption ItemMigrateOption;
    }
}
