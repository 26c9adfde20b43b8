/*
 * Stored template kinds: one for each mapping or renaming screen, plus site or list templates,
 * valued 0 to 5.
 */
using System.Windows.Controls;
using System.Windows;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.View
{
    #region TemplateCategory
    public enum TemplateCategory
    {
        RenamingRulesTemplates,
        ColumnMappingTemplates,
        PermissionMappingTemplates,
        UserMappingTemplates,
        DomainMappingTemplates,
        SiteOrListTemplates
    }
    #endregion
}
