// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPSchemaConstants
    {
        internal const string AllowFolderCreation = "d:AllowsFolderCreation";
        internal const string BaseTemplate = "d:BaseTemplate";
        internal const string BaseType = "d:BaseType";
        internal const string ContentTypeQuery = "{0}/_api/web/lists(guid'{1}')/ContentTypes";
        internal const string Description = "d:Description";
        internal const string EnableMinorVersions = "d:EnableMinorVersions";
        internal const string EnableModeration = "d:EnableModeration";
        internal const string EntityTypeName = "d:EntityTypeName";
        internal const string FieldListQuery = "{0}/_api/web/lists(guid'{1}')/Fields";
        internal const string Hidden = "d:Hidden";
        internal const string Id = "//m:properties/d:Id";
        internal const string ImageUrl = "d:ImageUrl";
        internal const string InternalName = "d:InternalName";
        internal const string IsCustomTemplate = "d:IsCustomTemplate";
        internal const string ItemCount = "d:ItemCount";
        internal const string ListQuery = "{0}/_api/web/lists(guid'{1}')";
        internal const string ListTemplateQuery = "{0}/_api/web/ListTemplates";
        internal const string Name = "d:Name";
        internal const string NewFieldSchemaQuery = "{0}/_api/web/lists(guid'{1}')/RootFolder";
        internal const string OnQuickLaunch = "d:OnQuickLaunch";
        internal const string ParentWebUrl = "d:ParentWebUrl";
        internal const string RootFolder = "d:ServerRelativeUrl";
        internal const string Row = "//m:properties";
        internal const string Title = "d:Title";
        internal const string Unique = "d:Unique";
        internal const string UniqueRoleCheckQuery = "{0}/_api/web/lists(guid'{1}')/FirstUniqueAncestorSecurableObject";
        internal const string VersioningEnabled = "d:EnableVersioning";
    }
}
