using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using FSUIManagement.Dialogs;
using FSUIManagement.NavigatePage;
using Pelvera.Dockit.Importing.Model;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Filter editor of the file-share settings hub: conditions on the files and folders the job
    /// imports, kept as the task's file and folder import rules.
    /// </summary>
    public partial class FSFilterPage : Page, IFilterAction
    {
        private readonly NavigationPages _navigationPages;
        private readonly Dictionary<AddFiltersUserControl, FilterType> _filters = new Dictionary<AddFiltersUserControl, FilterType>();

        public FSFilterPage(NavigationPages navigationPages)
        {
            _navigationPages = navigationPages;
            InitializeComponent();
            cboFilterType.Items.Add(FilterType.File);
            cboFilterType.Items.Add(FilterType.Folder);
            cboFilterType.SelectedIndex = 0;
        }

        private void FSFilterPage_Loaded(object sender, RoutedEventArgs e)
        {
            _navigationPages.CurrentSettingsPage = SavePage.FilterPage;
        }

        private void btnAddFilter_Click(object sender, RoutedEventArgs e)
        {
            AddFiltersUserControl filter = new AddFiltersUserControl(this, true) { Tag = "FileProperties", Uid = Guid.NewGuid().ToString() };
            _filters.Add(filter, (FilterType)cboFilterType.SelectedItem);
            FiltersPanel.Children.Add(filter);
        }

        public void Remove(string uid, string elementType)
        {
            AddFiltersUserControl filter = _filters.Keys.FirstOrDefault(f => f.Uid == uid);
            if (filter != null)
            {
                _filters.Remove(filter);
                FiltersPanel.Children.Remove(filter);
            }
        }

        public bool Validate()
        {
            return _filters.All(f => f.Key.Validate(f.Value));
        }

        /// <summary>
        /// The conditions of a level with filter rows replace that level's rules: each shown as
        /// "field operator value", and joined by their connectors into the rule query.
        /// </summary>
        public void Save()
        {
            TaskSettings settings = _navigationPages.TaskSettings ?? _navigationPages.ListTaskSettings;
            foreach (FilterType type in new[] { FilterType.File, FilterType.Folder })
            {
                List<AddFiltersUserControl> rows = _filters.Where(f => f.Value == type && f.Key.GetField() != null).Select(f => f.Key).ToList();
                if (rows.Count == 0)
                {
                    continue;
                }
                List<string> display = rows.Select(r => r.GetField().FieldName + " " + r.GetOperator() + " " + r.GetValue()).ToList();
                string query = string.Join(" ", rows.Select((r, i) => (i > 0 ? r.GetConnectorOperator() + " " : string.Empty) + display[i]));
                if (type == FilterType.File)
                {
                    settings.Rule.ApplyImportCondition = true;
                    settings.Rule.ImportIfRuleSatisfied = true;
                    settings.Rule.FileRuleQuery = query;
                    settings.Rule.Rules.Display = display;
                }
                else
                {
                    settings.FolderRule.ApplyImportCondition = true;
                    settings.FolderRule.ImportIfRuleSatisfied = true;
                    settings.FolderRule.FolderRuleQuery = query;
                    settings.FolderRule.Rules.Display = display;
                }
            }
        }
    }
}
