using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.XPlica;
using SPUIManagement.SPUIPage;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Domain mapping editor of the settings hub: source and target domain pairs, kept as a
    /// template in the domain mapping folder under the name the task's lookup settings record.
    /// </summary>
    public partial class DomainMappingPage : Page
    {
        private readonly MovingPage _movingPage;
        private readonly ObservableCollection<DomainMapping> _domains = new ObservableCollection<DomainMapping>();

        public DomainMappingPage(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
            DomainGrid.ItemsSource = _domains;
            Refresh();
            string templateName = _movingPage.TaskSettings.Lookup.DomainTemplateName;
            if (!string.IsNullOrEmpty(templateName))
            {
                cboTemplates.Text = templateName;
                LoadTemplates();
            }
        }

        private void DomainMappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            _movingPage.SPSave = SavePage.DomainMapping;
        }

        private static string TemplatePath(string templateName)
        {
            return Path.Combine(TaskManagerBase.DomainMappingFolderPath, templateName + ".xml");
        }

        /// <summary>Each pair needs both domains; a row left wholly empty is ignored.</summary>
        public bool Validate()
        {
            bool valid = _domains.All(d => string.IsNullOrWhiteSpace(d.Source) == string.IsNullOrWhiteSpace(d.Target));
            DomainErrTxtBlk.Visibility = valid ? Visibility.Collapsed : Visibility.Visible;
            return valid;
        }

        /// <summary>Drops the empty rows; the pairs are written as a template when the task is saved.</summary>
        public void Save()
        {
            foreach (DomainMapping empty in _domains.Where(d => string.IsNullOrWhiteSpace(d.Source) && string.IsNullOrWhiteSpace(d.Target)).ToList())
            {
                _domains.Remove(empty);
            }
        }

        /// <summary>Writes the complete pairs as the named template; false when there are none.</summary>
        public bool SaveAstemplate(string templateName)
        {
            DomainMappingSettings settings = new DomainMappingSettings();
            settings.DomainItems.AddRange(_domains.Where(d => !string.IsNullOrWhiteSpace(d.Source) && !string.IsNullOrWhiteSpace(d.Target)));
            if (settings.DomainItems.Count == 0 || string.IsNullOrWhiteSpace(templateName))
            {
                return false;
            }
            Directory.CreateDirectory(TaskManagerBase.DomainMappingFolderPath);
            XmlSerializationManager<DomainMappingSettings>.Serialize(settings, TemplatePath(templateName));
            return File.Exists(TemplatePath(templateName));
        }

        /// <summary>Replaces the pairs with those of the template chosen in the list.</summary>
        public void LoadTemplates()
        {
            DomainMappingSettings settings = XmlSerializationManager<DomainMappingSettings>.Deserialize(TemplatePath(cboTemplates.Text.Trim()));
            if (settings == null)
            {
                return;
            }
            _domains.Clear();
            foreach (DomainMapping domain in settings.DomainItems)
            {
                _domains.Add(domain);
            }
        }

        /// <summary>Saves the pairs under the name typed in the template list.</summary>
        public void SaveTemplate()
        {
            if (Validate() && SaveAstemplate(cboTemplates.Text.Trim()))
            {
                Refresh();
            }
        }

        /// <summary>Lists the saved domain templates.</summary>
        public void Refresh()
        {
            string text = cboTemplates.Text;
            cboTemplates.Items.Clear();
            if (Directory.Exists(TaskManagerBase.DomainMappingFolderPath))
            {
                foreach (string path in Directory.GetFiles(TaskManagerBase.DomainMappingFolderPath, "*.xml"))
                {
                    cboTemplates.Items.Add(Path.GetFileNameWithoutExtension(path));
                }
            }
            cboTemplates.Text = text;
        }
    }
}
