// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPSchemaConstants
    {
        internal const string AllowFolderCreation = "Allow folder creation";
        internal const string BaseTemplate = "Base template";
        internal const string BaseType = "Base type";
        internal const string ContentTypeQuery = "Content type query";
        internal const string Description = "Description";
        internal const string EnableMinorVersions = "Enable minor versions";
        internal const string EnableModeration = "Enable moderation";
        internal const string EntityTypeName = "Entity type name";
        internal const string FieldListQuery = "Field list query";
        internal const string Hidden = "Hidden";
        internal const string Id = "Id";
        internal const string ImageUrl = "Image url";
        internal const string InternalName = "Internal name";
        internal const string IsCustomTemplate = "Is custom template";
        internal const string ItemCount = "Item count";
        internal const string ListQuery = "List query";
        internal const string ListTemplateQuery = "List template query";
        internal const string Name = "Name";
        internal const string NewFieldSchemaQuery = "New field schema query";
        internal const string OnQuickLaunch = "On quick launch";
        internal const string ParentWebUrl = "Parent web url";
        internal const string RootFolder = "Root folder";
        internal const string Row = "Row";
        internal const string Title = "Title";
        internal const string Unique = "Unique";
        internal const string UniqueRoleCheckQuery = "Unique role check query";
        internal const string VersioningEnabled = "Versioning enabled";
    }
}
