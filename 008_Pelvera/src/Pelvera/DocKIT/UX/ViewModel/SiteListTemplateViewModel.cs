using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.XPlica;
using ListTemplateOptionsManager = Pelvera.DocKIT.Core.Settings.ListTemplateOptionsManager;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The site and list template mapping of a SharePoint job: each source list template (SourceName)
    /// with the target template a list is created from (TargetName), kept as a template file in the
    /// list creation folder.
    /// </summary>
    public class SiteListTemplateViewModel : ViewModelBase
    {
        // Kept as a number so the view model loads where the WPF assemblies do not.
        private int _siteListErrorMsgVisibility = (int)Visibility.Collapsed;

        private UserMappingModel _selected;

        public ProjectSettings _projectSettings;

        /// <summary>The template the rows were read from.</summary>
        public string SiteListTemplateFile { get; set; } = string.Empty;

        public ObservableCollection<UserMappingModel> UserMappingItems { get; } = new ObservableCollection<UserMappingModel>();

        public Visibility SiteListErrorMsgVisibility
        {
            get { return (Visibility)_siteListErrorMsgVisibility; }
            set { _siteListErrorMsgVisibility = (int)value; OnPropertyChanged(); }
        }

        public SiteListTemplateViewModel(ProjectSettings projectSettings)
        {
            _projectSettings = projectSettings;
        }

        /// <summary>The file of a template name (or the path itself when one is given).</summary>
        public static string TemplateFile(string template)
        {
            return Path.IsPathRooted(template) ? template : Path.Combine(TaskManagerBase.ListCreationOptionFolderPath, template + ".xml");
        }

        /// <summary>Reads the template's pairs as rows, then adds the empty row new pairs are typed in.</summary>
        public void LoadItemsFromFile(string template)
        {
            UserMappingItems.Clear();
            if (!string.IsNullOrEmpty(template) && File.Exists(TemplateFile(template)))
            {
                ListTemplateOptionsManager settings = ListTemplateOptionsManager.LoadAsync(TemplateFile(template)).GetAwaiter().GetResult();
                foreach (TemplatePair pair in settings.Templates.MappedTemplates)
                {
                    UserMappingItems.Add(new UserMappingModel { SourceName = pair.SourceListTemplate, TargetName = pair.TargetListTemplate, CanEdit = true });
                }
            }
            UserMappingItems.Add(new UserMappingModel { SourceName = string.Empty, TargetName = string.Empty, CanEdit = true, IsLastItem = true });
        }

        /// <summary>Writes the rows that name both templates as the template of that name.</summary>
        public void SaveAsTemplate(string templateName)
        {
            ListTemplateOptionsManager settings = new ListTemplateOptionsManager();
            settings.Templates.MappedTemplates.AddRange(UserMappingItems
                .Where(r => !string.IsNullOrWhiteSpace(r.SourceName) && !string.IsNullOrWhiteSpace(r.TargetName))
                .Select(r => new TemplatePair(r.SourceName.Trim(), r.TargetName.Trim())));
            string file = TemplateFile(templateName);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            settings.SaveAsync(file).GetAwaiter().GetResult();
            SiteListTemplateFile = templateName;
        }

        public void ChangeSelectedItem(UserMappingModel item)
        {
            _selected = item;
        }

        /// <summary>The selected row (else the empty last row) takes the source template picked for it.</summary>
        public void ChangeSourceItemValue(UserMappingSourceChildrenItem child)
        {
            UserMappingModel row = _selected ?? UserMappingItems.LastOrDefault();
            if (row == null) return;
            row.SourceName = child.SourceName;
            if (UserMappingItems.All(i => !string.IsNullOrEmpty(i.SourceName)))
                UserMappingItems.Add(new UserMappingModel { SourceName = string.Empty, TargetName = string.Empty, CanEdit = true, IsLastItem = true });
        }

        /// <summary>The selected row (else the empty last row) takes the target template picked for it.</summary>
        public void ChangeTargetItemValue(UserMappingSourceChildrenItem child)
        {
            UserMappingModel row = _selected ?? UserMappingItems.LastOrDefault();
            if (row == null) return;
            row.TargetName = child.TargetName;
        }
    }
}
