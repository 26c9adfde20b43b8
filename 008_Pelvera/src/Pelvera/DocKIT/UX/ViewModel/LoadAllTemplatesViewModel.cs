using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using TaskManagerBase = Pelvera.XPlica.TaskManagerBase;
using SPUIManagement.Wizards.Views;
using Names = Pelvera.DocKIT.UX.View.Properties.Resources;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The saved templates of one kind that a mapping screen may load: those the template save
    /// dialog wrote, in the SharePoint templates folder for SharePoint jobs, else in the kind's own folder.
    /// </summary>
    public class LoadAllTemplatesViewModel : ViewModelBase
    {
        public const string TemplateFileName = Names.TemplateFileName;
        private string _selectedTemplate;

        public LoadAllTemplatesViewModel(TemplateCategory category, string callerName, bool isSharePointTemplate)
        {
            Category = category;
            CallerName = callerName;
            TemplateFolder = GetTemplateFolder(category, isSharePointTemplate);
        }

        public TemplateCategory Category { get; }

        /// <summary>The screen that asked for the templates.</summary>
        public string CallerName { get; }

        public string TemplateFolder { get; }

        public ObservableCollection<string> Templates { get; } = new ObservableCollection<string>();

        public string SelectedTemplate
        {
            get { return _selectedTemplate; }
            set { _selectedTemplate = value; OnPropertyChanged(); }
        }

        public string SelectedTemplateFile
        {
            get { return string.IsNullOrEmpty(SelectedTemplate) ? string.Empty : Path.Combine(TemplateFolder, string.Format(TemplateFileName, SelectedTemplate)); }
        }

        /// <summary>The folder the template save dialog writes a kind's templates to.</summary>
        public static string GetTemplateFolder(TemplateCategory category, bool isSharePointTemplate)
        {
            if (isSharePointTemplate)
            {
                return Path.Combine(TaskManagerBase.ConfigFolderPath, Names.spConfigFileName, Names.spTemplates + category);
            }
            switch (category)
            {
                case TemplateCategory.ColumnMappingTemplates:
                    return Path.Combine(TaskManagerBase.ConfigFolderPath, Names.ReferenceListFolderName);
                case TemplateCategory.DomainMappingTemplates:
                    return Path.Combine(TaskManagerBase.ConfigFolderPath, Names.OptionsFolderName, Names.DomainMappingTemplatesFolderName);
                case TemplateCategory.PermissionMappingTemplates:
                    return Path.Combine(TaskManagerBase.ConfigFolderPath, Names.OptionsFolderName, Names.PermissionMappingTemplatesFolderName);
                case TemplateCategory.SiteOrListTemplates:
                    return Path.Combine(TaskManagerBase.ConfigFolderPath, Names.OptionsFolderName, Names.ListTemplateOptionsFolderName);
                case TemplateCategory.UserMappingTemplates:
                    return Path.Combine(TaskManagerBase.ConfigFolderPath, Names.OptionsFolderName, Names.UserMappingTemplatesFolderName);
            }
            return string.Empty;
        }

        /// <summary>Lists the names of the templates in the folder.</summary>
        public void Load()
        {
            Templates.Clear();
            SelectedTemplate = null;
            if (string.IsNullOrEmpty(TemplateFolder) || !Directory.Exists(TemplateFolder))
            {
                return;
            }
            foreach (string file in Directory.GetFiles(TemplateFolder, string.Format(TemplateFileName, "*")).OrderBy(f => f))
            {
                Templates.Add(Path.GetFileNameWithoutExtension(file));
            }
        }

        /// <summary>The source and target pairs of the selected template.</summary>
        public async Task<List<KeyValuePair<string, string>>> ReadSelectedAsync()
        {
            string file = SelectedTemplateFile;
            if (string.IsNullOrEmpty(file) || !File.Exists(file))
            {
                return new List<KeyValuePair<string, string>>();
            }
            switch (Category)
            {
                case TemplateCategory.PermissionMappingTemplates:
                    return (await PermissionMappingSetting.LoadAsync(file)).PermissionMappingItems.Select(i => Pair(i.Source, i.Target)).ToList();
                case TemplateCategory.UserMappingTemplates:
                    return (await UserMappingSettings.LoadAsync(file)).UserMappingItems.Select(i => Pair(i.Source, i.Target)).ToList();
                case TemplateCategory.DomainMappingTemplates:
                    return (await DomainMappingSettings.LoadAsync(file)).DomainItems.Select(i => Pair(i.Source, i.Target)).ToList();
                case TemplateCategory.SiteOrListTemplates:
                    return (await ListTemplateOptionsManager.LoadAsync(file)).Templates.MappedTemplates.Select(i => Pair(i.SourceListTemplate, i.TargetListTemplate)).ToList();
                case TemplateCategory.ColumnMappingTemplates:
                    return (await ColumnMappingSettings.LoadAsync(file)).FolderMetadataColumns.Select(i => Pair(i.SourceColumn, i.SharePointColumn)).ToList();
            }
            return new List<KeyValuePair<string, string>>();
        }

        private static KeyValuePair<string, string> Pair(string source, string target)
        {
            return new KeyValuePair<string, string>(source, target);
        }
    }
}
