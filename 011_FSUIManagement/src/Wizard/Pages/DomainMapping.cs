using System.Collections.Generic;
using System.Linq;
using FSUIManagement.NavigatePage;
using Pelvera.DMS.Controls;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>Domain mapping editor of the file-share settings hub; the task keeps its template's name.</summary>
    public class DomainMapping : SourceTargetMappingPage
    {
        public DomainMapping(NavigationPages navigationPages)
            : base(navigationPages, SavePage.DomainMapping, "Source domain", "Target domain")
        {
            Refresh();
            Load(navigationPages.TaskSettings?.PermissionsMappingOptions.DomainTemplateName);
        }

        protected override IEnumerable<string> TemplateNames()
        {
            return StoredTemplates(name => MappingBase.GetDomainMappingSettingsFile(name, false));
        }

        protected override IEnumerable<MappingRow> ReadTemplate(string templateName)
        {
            return PermissionsMappingSettings.CreateInstance(templateName, false, true, false).PermissionsMapping.DomainsList
                .Select(d => new MappingRow { Source = d.Source, Destination = d.Destination });
        }

        protected override void WriteTemplate(string templateName, List<MappingRow> rows)
        {
            PermissionsMappingSettings settings = PermissionsMappingSettings.CreateInstance(templateName, false, true, false);
            settings.TemplateName = templateName;
            settings.PermissionsMapping.DomainsList = rows.Select(r => new MappingDomains { Source = r.Source.Trim(), Destination = r.Destination.Trim() }).ToList();
            settings.Save(false, true);
        }

        /// <summary>With a name, writes the pairs as that template and records it on the task.</summary>
        public void Save(string templateName)
        {
            if (SaveAs(templateName))
            {
                _navigationPages.TaskSettings.PermissionsMappingOptions.DomainTemplateName = templateName;
            }
        }
    }
}
