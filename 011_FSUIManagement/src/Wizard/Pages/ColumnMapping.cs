using System.Collections.Generic;
using System.Linq;
using FSUIManagement.NavigatePage;
using Pelvera.DMS.Controls;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Column mapping editor of the file-share settings hub: metadata file columns and the
    /// SharePoint columns they fill, kept on the task and as mapping templates.
    /// </summary>
    public class ColumnMapping : SourceTargetMappingPage
    {
        public ColumnMapping(NavigationPages navigationPages)
            : base(navigationPages, SavePage.ColumnMapping, "Source column", "Target column")
        {
        }

        /// <summary>Shows the task's own mapped columns, or those of the list job's template.</summary>
        public void Load()
        {
            Refresh();
            if (_navigationPages.ListTaskSettings != null)
            {
                Load(_navigationPages.ListTaskSettings?.Lookup.TemplateName);
                return;
            }
            cboTemplates.Text = _navigationPages.TaskSettings.MappingMetadata.TemplateName;
            Rows.Clear();
            foreach (MappingColumns column in _navigationPages.TaskSettings.MappingMetadata.MappingColumns.Columns)
            {
                Rows.Add(new MappingRow { Source = column.Source, Destination = column.Destination });
            }
        }

        protected override IEnumerable<string> TemplateNames()
        {
            return StoredTemplates(name => MappingBase.GetMappingSettingsFile(name, false));
        }

        protected override IEnumerable<MappingRow> ReadTemplate(string templateName)
        {
            return MappingSettings.CreateInstance(templateName, false).ColumnMapping.Columns
                .Select(c => new MappingRow { Source = c.Source, Destination = c.Destination });
        }

        protected override void WriteTemplate(string templateName, List<MappingRow> rows)
        {
            MappingSettings template = MappingSettings.CreateInstance(templateName, false);
            template.TemplateName = templateName;
            template.ColumnMapping.Columns = rows.Select(r => new MappingColumns(r.Destination.Trim(), string.Empty, r.Source.Trim(), string.Empty)).ToList();
            template.Save();
        }

        /// <summary>
        /// Keeps the mapped columns on the task (a list job keeps the template named in the list);
        /// no pairs means no column mapping.
        /// </summary>
        public void Save(string taskType)
        {
            string templateName = cboTemplates.Text.Trim();
            if (_navigationPages.ListTaskSettings != null)
            {
                if (SaveAs(templateName))
                {
                    _navigationPages.ListTaskSettings.Lookup.TemplateName = templateName;
                }
                return;
            }
            List<MappingRow> rows = CompleteRows();
            var mapping = _navigationPages.TaskSettings.MappingMetadata;
            mapping.TemplateName = templateName;
            mapping.MappingColumns.Columns = rows.Select(r => new MappingColumns(r.Destination.Trim(), string.Empty, r.Source.Trim(), string.Empty)).ToList();
            mapping.ColumnMappingOptions = rows.Count > 0 ? Pelvera.Dockit.Importing.Model.ColumnMappingOptions.SpecifyColumnMapping : Pelvera.Dockit.Importing.Model.ColumnMappingOptions.NoColumnMapping;
        }
    }
}
