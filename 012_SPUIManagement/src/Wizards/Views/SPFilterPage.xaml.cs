using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using FSUIManagement;
using Pelvera.XPlica.Exporting.Model;
using SPUIManagement.SPUIPage;
using SPUIManagement.SPUIUserControl;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Filter editor of the settings hub: one filter row per condition on sites, lists, folders or
    /// files, kept in the task's metadata rules of that level.
    /// </summary>
    public partial class SPFilterPage : Page, IFilterAction
    {
        private readonly MovingPage _movingPage;

        public SPFilterPage(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
            foreach (FilterType type in Enum.GetValues(typeof(FilterType)))
            {
                cboFilterType.Items.Add(type);
            }
            cboFilterType.SelectedIndex = 0;
            foreach (FilterType type in Enum.GetValues(typeof(FilterType)))
            {
                foreach (MigrationRules rule in Rules(type).Where(r => r.SubRules != null))
                {
                    AddFilter(type, rule.SubRules);
                }
            }
        }

        private void SPFilterPage_Loaded(object sender, RoutedEventArgs e)
        {
            _movingPage.SPSave = SavePage.FilterPage;
        }

        /// <summary>The field list each level's filter rows offer.</summary>
        private static string Tag(FilterType type)
        {
            switch (type)
            {
                case FilterType.List: return CurrentConstants.StrFilterToGetListItemInLibrary;
                case FilterType.Folder: return CurrentConstants.StrFolderItem;
                case FilterType.File: return CurrentConstants.StrFilesInLibraryListItem;
                default: return type.ToString();
            }
        }

        private List<MigrationRules> Rules(FilterType type)
        {
            TaskSettings settings = _movingPage.TaskSettings;
            switch (type)
            {
                case FilterType.List: return settings.ListMetadataRules;
                case FilterType.Folder: return settings.FolderMetadataRules;
                case FilterType.File: return settings.ItemMetadataRules;
                default: return settings.WebMetadataRules;
            }
        }

        private AddFiltersUserControl AddFilter(FilterType type, MetadataSubRules saved)
        {
            AddFiltersUserControl filter = new AddFiltersUserControl(this, true)
            {
                Tag = Tag(type),
                Uid = Guid.NewGuid().ToString(),
                DataContext = type
            };
            if (saved != null)
            {
                filter.Field = saved.DisplayName;
                filter.Operator = saved.Operator;
                filter.FilterValue = saved.Value;
                filter.FilterDateValue = saved.Value;
            }
            FiltersPanel.Children.Add(filter);
            return filter;
        }

        private void btnAddFilter_Click(object sender, RoutedEventArgs e)
        {
            AddFilter((FilterType)cboFilterType.SelectedItem, null);
        }

        public void Remove(string uid, string elementType)
        {
            UIElement filter = FiltersPanel.Children.OfType<AddFiltersUserControl>().FirstOrDefault(f => f.Uid == uid);
            if (filter != null)
            {
                FiltersPanel.Children.Remove(filter);
            }
        }

        public bool Validate()
        {
            return FiltersPanel.Children.OfType<AddFiltersUserControl>().All(f => f.Validate((FilterType)f.DataContext));
        }

        /// <summary>Writes every row with a field into its level's rules, replacing the rules kept before.</summary>
        public void Save()
        {
            foreach (FilterType type in Enum.GetValues(typeof(FilterType)))
            {
                List<MigrationRules> rules = Rules(type);
                rules.Clear();
                foreach (AddFiltersUserControl filter in FiltersPanel.Children.OfType<AddFiltersUserControl>().Where(f => (FilterType)f.DataContext == type))
                {
                    FieldInfo field = filter.GetField();
                    if (field == null)
                    {
                        continue;
                    }
                    string value = filter.GetValue();
                    MigrationRules rule = new MigrationRules(field.FieldName + " " + filter.GetOperator() + " " + value, field.FieldInternalName + " " + filter.GetOperator() + " " + value);
                    rule.SubRules = new MetadataSubRules(field.FieldName, field.FieldInternalName, filter.GetOperator(), value, field.FieldType, filter.GetConnectorOperator());
                    rules.Add(rule);
                }
            }
        }
    }
}
