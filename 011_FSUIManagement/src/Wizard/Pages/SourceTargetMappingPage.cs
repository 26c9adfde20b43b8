using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using FSUIManagement.NavigatePage;
using Pelvera.DMS.Controls;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// A settings hub editor of source and destination pairs (domains, users, columns) kept as a
    /// named mapping template: the template list, the pairs and their error line.
    /// </summary>
    public abstract class SourceTargetMappingPage : System.Windows.Controls.Page
    {
        public class MappingRow
        {
            public string Source { get; set; } = string.Empty;
            public string Destination { get; set; } = string.Empty;
        }

        protected readonly NavigationPages _navigationPages;
        protected readonly ObservableCollection<MappingRow> Rows = new ObservableCollection<MappingRow>();
        protected readonly ComboBox cboTemplates = new ComboBox { IsEditable = true, Width = 250, Margin = new Thickness(0, 0, 0, 5), HorizontalAlignment = HorizontalAlignment.Left };
        private readonly TextBlock _errorText = new TextBlock { Visibility = Visibility.Collapsed, Foreground = System.Windows.Media.Brushes.Red };

        protected SourceTargetMappingPage(NavigationPages navigationPages, SavePage savePage, string sourceHeader, string destinationHeader)
        {
            _navigationPages = navigationPages;
            DataGrid grid = new DataGrid { AutoGenerateColumns = false, CanUserAddRows = true, ItemsSource = Rows };
            grid.Columns.Add(new DataGridTextColumn { Header = sourceHeader, Binding = new Binding(nameof(MappingRow.Source)), Width = new DataGridLength(1, DataGridLengthUnitType.Star) });
            grid.Columns.Add(new DataGridTextColumn { Header = destinationHeader, Binding = new Binding(nameof(MappingRow.Destination)), Width = new DataGridLength(1, DataGridLengthUnitType.Star) });
            _errorText.Text = "Please enter both the " + sourceHeader.ToLower() + " and the " + destinationHeader.ToLower() + ".";
            DockPanel panel = new DockPanel { Margin = new Thickness(10) };
            DockPanel.SetDock(cboTemplates, Dock.Top);
            DockPanel.SetDock(_errorText, Dock.Bottom);
            panel.Children.Add(cboTemplates);
            panel.Children.Add(_errorText);
            panel.Children.Add(grid);
            Content = panel;
            Loaded += (sender, e) => _navigationPages.CurrentSettingsPage = savePage;
        }

        /// <summary>The templates of this kind that exist.</summary>
        protected abstract IEnumerable<string> TemplateNames();

        /// <summary>The pairs of the named template.</summary>
        protected abstract IEnumerable<MappingRow> ReadTemplate(string templateName);

        /// <summary>Writes the complete pairs as the named template.</summary>
        protected abstract void WriteTemplate(string templateName, List<MappingRow> rows);

        /// <summary>The template folders of the mapping store that hold a file of this kind.</summary>
        protected static IEnumerable<string> StoredTemplates(Func<string, string> templateFile)
        {
            string root = Path.GetDirectoryName(MappingBase.GetMappingSettingsFolder("x", false));
            return Directory.Exists(root)
                ? Directory.GetDirectories(root).Select(Path.GetFileName).Where(name => File.Exists(templateFile(name)))
                : Enumerable.Empty<string>();
        }

        protected List<MappingRow> CompleteRows()
        {
            return Rows.Where(r => !string.IsNullOrWhiteSpace(r.Source) && !string.IsNullOrWhiteSpace(r.Destination)).ToList();
        }

        /// <summary>Fills the pairs from the named template, when there is one.</summary>
        protected void Load(string templateName)
        {
            if (string.IsNullOrEmpty(templateName))
            {
                return;
            }
            cboTemplates.Text = templateName;
            Rows.Clear();
            foreach (MappingRow row in ReadTemplate(templateName))
            {
                Rows.Add(row);
            }
        }

        /// <summary>Each pair needs both names; a row left wholly empty is ignored.</summary>
        public bool Validate()
        {
            bool valid = Rows.All(r => string.IsNullOrWhiteSpace(r.Source) == string.IsNullOrWhiteSpace(r.Destination));
            _errorText.Visibility = valid ? Visibility.Collapsed : Visibility.Visible;
            return valid;
        }

        /// <summary>Writes the pairs under the name; false when the name or the pairs are missing.</summary>
        protected bool SaveAs(string templateName)
        {
            List<MappingRow> rows = CompleteRows();
            if (string.IsNullOrWhiteSpace(templateName) || rows.Count == 0)
            {
                return false;
            }
            WriteTemplate(templateName, rows);
            return true;
        }

        public void LoadTemplates()
        {
            Load(cboTemplates.Text.Trim());
        }

        public void SaveTemplate()
        {
            if (Validate() && SaveAs(cboTemplates.Text.Trim()))
            {
                Refresh();
            }
        }

        public void Refresh()
        {
            string text = cboTemplates.Text;
            cboTemplates.Items.Clear();
            foreach (string name in TemplateNames())
            {
                cboTemplates.Items.Add(name);
            }
            cboTemplates.Text = text;
        }
    }
}
