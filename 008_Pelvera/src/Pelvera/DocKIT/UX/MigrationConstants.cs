using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX
{
    /// <summary>Names the mapping screens compare a new job's category with, and pass as the caller of the template list.</summary>
    public static class MigrationConstants
    {
        /// <summary>The category of a SharePoint job, the name of its job type.</summary>
        public const string SharePoint = nameof(JobType.SharePoint);

        /// <summary>The permission mapping screen, as the caller of the template list.</summary>
        public const string PermissionMappingTemplate = "PermissionMappingTemplate";
    }

    /// <summary>The screens that ask the template list for their templates.</summary>
    public static class TemplateSubCompany
    {
        public const string UserMappingTemplates = "UserMappingTemplates";
    }
}
