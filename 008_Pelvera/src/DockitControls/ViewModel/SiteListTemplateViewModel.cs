using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using DockitControls.Model;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.Windows.Application.Logging;
using UserMappingSourceChildrenItem = Pelvera.DocKIT.UX.ViewModel.UserMappingSourceChildrenItem;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// A site and list template mapping: each source list template with the target template a
    /// list is created from, kept as the template pairs of its file in the site list folder.
    /// </summary>
    public class SiteListTemplateViewModel : MappingTemplateViewModel
    {
        private UserMappingModel selected;

        public string SiteListTemplateFile { get; set; } = string.Empty;

        public ObservableCollection<SiteListMappingModel> SiteListItems { get; } = new ObservableCollection<SiteListMappingModel>();

        private string TemplateFile
        {
            get
            {
                if (!IsNew && !string.IsNullOrEmpty(SiteListTemplateFile)) return SiteListTemplateFile;
                string folder = Pelvera.XPlica.TaskManagerBase.ConfigFolderPath + (IsO365Template ? SharedConstants.SiteListMappingsSubFolderName365 : SharedConstants.SiteListMappingsSubFolderName);
                return Path.Combine(folder, Templatename + SharedConstants.xml);
            }
        }

        public void Load()
        {
            SiteListItems.Clear();
            if (!IsNew && File.Exists(TemplateFile))
            {
                ListTemplateOptionsManager settings = ListTemplateOptionsManager.LoadAsync(TemplateFile).GetAwaiter().GetResult();
                foreach (TemplatePair pair in settings.Templates.MappedTemplates)
                {
                    SiteListItems.Add(new SiteListMappingModel { SourceTemplateName = pair.SourceListTemplate, TargetTemplateName = pair.TargetListTemplate });
                }
            }
            SiteListItems.Add(new SiteListMappingModel());
        }

        public void ChangeSelectedItem(UserMappingModel item)
        {
            selected = item;
        }

        public void ChangeSourceItemValue(UserMappingSourceChildrenItem child)
        {
            Current().SourceTemplateName = child.SourceName;
        }

        public void ChangeTargetItemValue(UserMappingSourceChildrenItem child)
        {
            Current().TargetTemplateName = child.TargetName;
        }

        /// <summary>The row being edited: the one named by the selected item, else the last (empty) row.</summary>
        private SiteListMappingModel Current()
        {
            IsDirty = true;
            SiteListMappingModel row = selected == null ? null : SiteListItems.FirstOrDefault(r => r.SourceTemplateName == selected.SourceName);
            row = row ?? SiteListItems.Last();
            if (row == SiteListItems.Last()) SiteListItems.Add(new SiteListMappingModel());
            return row;
        }

        /// <summary>Writes the pairs that name both templates.</summary>
        public void SaveSiteListTemplates()
        {
            try
            {
                var settings = new ListTemplateOptionsManager();
                settings.Templates.MappedTemplates.AddRange(SiteListItems.Where(r => !string.IsNullOrWhiteSpace(r.SourceTemplateName) && !string.IsNullOrWhiteSpace(r.TargetTemplateName))
                    .Select(r => new TemplatePair(r.SourceTemplateName, r.TargetTemplateName)));
                Directory.CreateDirectory(Path.GetDirectoryName(TemplateFile));
                settings.SaveAsync(TemplateFile).GetAwaiter().GetResult();
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteListTemplateViewModel", "SaveSiteListTemplates", ex.Message);
            }
        }
    }
}
