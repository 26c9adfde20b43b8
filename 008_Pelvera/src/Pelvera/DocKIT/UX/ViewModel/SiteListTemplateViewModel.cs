using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
using ListTemplateCollection = Microsoft.SharePoint.Client.ListTemplateCollection;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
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

        /// <summary>The list templates of the source site and of the target site, offered for the selected row.</summary>
        public ObservableCollection<UserMappingSourceChildrenItem> SourceChildrenItems { get; } = new ObservableCollection<UserMappingSourceChildrenItem>();
        public ObservableCollection<UserMappingSourceChildrenItem> TargetChildrenItems { get; } = new ObservableCollection<UserMappingSourceChildrenItem>();

        /// <summary>The target site and the source site the templates are read from.</summary>
        public SPOnlineClaimsContext _context;
        public SPClaimsContext _spContext;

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

        /// <summary>Reads the rows of the job's template.</summary>
        public void Load()
        {
            LoadItemsFromFile(SiteListTemplateFile);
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

        /// <summary>
        /// Offers the list templates of the source site and of the target site for the row; lists
        /// already filled are kept.
        /// </summary>
        public async Task EnumurateSourceChildren(UserMappingModel row)
        {
            ChangeSelectedItem(row);
            if (SourceChildrenItems.Count == 0 && _spContext?.Web != null)
            {
                foreach (var template in _spContext.Web.AllAvailableListTemplates)
                    SourceChildrenItems.Add(new UserMappingSourceChildrenItem { SourceName = template.TemlateName, DisplayName = template.TemplateDisplayName });
            }
            if (TargetChildrenItems.Count == 0 && _context != null)
            {
                foreach (KeyValuePair<string, string> template in await Task.Run(() => TargetListTemplates()))
                    TargetChildrenItems.Add(new UserMappingSourceChildrenItem { TargetName = template.Key, DisplayName = template.Value });
            }
        }

        private List<KeyValuePair<string, string>> TargetListTemplates()
        {
            using (ClientContext ctx = _context.CreateClientContext())
            {
                ListTemplateCollection templates = ctx.Web.ListTemplates;
                ctx.Load(templates);
                ctx.ExecuteQuery();
                return templates.Select(t => new KeyValuePair<string, string>(t.InternalName, t.Name)).ToList();
            }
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
