using System.Collections.Generic;
using System.Linq;
using FSUIManagement.NavigatePage;
using Pelvera.DMS.Controls;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>User mapping editor of the file-share settings hub; the task keeps its template's name.</summary>
    public class UserMapping : SourceTargetMappingPage
    {
        public UserMapping(NavigationPages navigationPages)
            : base(navigationPages, SavePage.UserMapping, "Source user", "Target user")
        {
            Refresh();
            Load(navigationPages.TaskSettings?.PermissionsMappingOptions.UserTemplateName);
        }

        protected override IEnumerable<string> TemplateNames()
        {
            return StoredTemplates(name => MappingBase.GetUsersMappingSettingsFile(name, false));
        }

        protected override IEnumerable<MappingRow> ReadTemplate(string templateName)
        {
            return PermissionsMappingSettings.CreateInstance(templateName, true, false, false).PermissionsMapping.UsersList
                .Select(d => new MappingRow { Source = d.Source, Destination = d.Destination });
        }

        protected override void WriteTemplate(string templateName, List<MappingRow> rows)
        {
            PermissionsMappingSettings settings = PermissionsMappingSettings.CreateInstance(templateName, true, false, false);
            settings.TemplateName = templateName;
            settings.PermissionsMapping.UsersList = rows.Select(r => new MappingUsers { Source = r.Source.Trim(), Destination = r.Destination.Trim() }).ToList();
            settings.Save(true, false);
        }

        /// <summary>With a name, writes the pairs as that template and records it on the task.</summary>
        public void Save(string templateName)
        {
            if (SaveAs(templateName))
            {
                _navigationPages.TaskSettings.PermissionsMappingOptions.UserTemplateName = templateName;
            }
        }
    }
}
