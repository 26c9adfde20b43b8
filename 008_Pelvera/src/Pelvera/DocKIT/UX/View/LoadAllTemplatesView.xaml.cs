using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Lists the saved templates of one kind; the chosen one's rows replace those of the mapping
    /// screen that opened it.
    /// </summary>
    public partial class LoadAllTemplatesView : UserControl
    {
        public LoadAllTemplatesView()
        {
            InitializeComponent();
        }

        private async void LoadTemplate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                LoadAllTemplatesViewModel viewModel = DataContext as LoadAllTemplatesViewModel;
                if (viewModel == null || string.IsNullOrEmpty(viewModel.SelectedTemplate))
                {
                    return;
                }
                List<KeyValuePair<string, string>> pairs = await viewModel.ReadSelectedAsync();
                if (viewModel.Category == TemplateCategory.ColumnMappingTemplates && Tag is ColumnMappingViewModel columns)
                {
                    // The column mapping screen hands in its own rows.
                    columns.MappingFileColumns.Clear();
                    foreach (var pair in pairs)
                        columns.MappingFileColumns.Add(new ColumnMappingModel { SourceColumn = pair.Key, TargetColumn = pair.Value });
                }
                else
                {
                    MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage;
                    Apply(mainPage._mainViewModel, viewModel, pairs);
                }
                Close_Click(sender, e);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(LoadAllTemplatesView), nameof(LoadTemplate_Click), ex.Message);
            }
        }

        private static void Apply(MainViewModel main, LoadAllTemplatesViewModel template, List<KeyValuePair<string, string>> pairs)
        {
            switch (template.Category)
            {
                case TemplateCategory.PermissionMappingTemplates:
                    main.PermissionMappingVM.Clear();
                    foreach (var pair in pairs)
                        main.PermissionMappingVM.PermissionItems.Add(new PermissionMappingModel { SourcePermissionName = pair.Key, TargetPermissionName = pair.Value, CanEdit = true });
                    main.PermissionMappingVM.AddNewItem();
                    break;
                case TemplateCategory.UserMappingTemplates:
                    main.UserMappingVM.UserMappingItems.Clear();
                    foreach (var pair in pairs)
                        main.UserMappingVM.UserMappingItems.Add(new UserMappingModel { SourceName = pair.Key, TargetName = pair.Value, CanEdit = true });
                    main.UserMappingVM.UserMappingItems.Add(new UserMappingModel { SourceName = string.Empty, TargetName = string.Empty, CanEdit = true, IsLastItem = true });
                    break;
                case TemplateCategory.SiteOrListTemplates:
                    main.SiteandListTemplateViewModel.LoadItemsFromFile(template.SelectedTemplateFile);
                    break;
                case TemplateCategory.DomainMappingTemplates:
                    main.ExplorerViewModel.SourceVsTargetDoamin.Clear();
                    foreach (var pair in pairs)
                        main.ExplorerViewModel.SourceVsTargetDoamin.Add(new DomainMappingModel { SourceDomainName = pair.Key, TargetDomainName = pair.Value, CanEdit = true });
                    main.ExplorerViewModel.SourceVsTargetDoamin.Add(new DomainMappingModel { SourceDomainName = string.Empty, TargetDomainName = string.Empty, CanEdit = true, IsLastItem = true });
                    break;
            }
        }

        /// <summary>Takes the list away and hides the cover it was shown in.</summary>
        private void Close_Click(object sender, RoutedEventArgs e)
        {
            Panel host = Parent as Panel;
            if (host == null)
            {
                return;
            }
            host.Children.Remove(this);
            if (host.Parent is Border cover)
            {
                cover.Visibility = Visibility.Collapsed;
            }
        }
    }
}
