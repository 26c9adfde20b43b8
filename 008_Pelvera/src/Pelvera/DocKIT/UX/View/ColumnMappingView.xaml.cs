using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The column mapping screen of a job: each source column with the SharePoint column it fills
    /// and its default value, the rows of the ColumnMappingViewModel it is bound to.
    /// </summary>
    public partial class ColumnMappingView : UserControl
    {
        public ColumnMappingView()
        {
            InitializeComponent();
        }

        private void LoadTemplate_Click(object sender, RoutedEventArgs e)
        {
            LoadTemplate();
        }

        private void SaveTemplate_Click(object sender, RoutedEventArgs e)
        {
            SaveTemplate();
        }

        private void Refresh_Click(object sender, RoutedEventArgs e)
        {
            RefreshChildern(true, false, false, false);
        }

        /// <summary>Lists the saved column mapping templates; the chosen one's rows replace the screen's.</summary>
        public void LoadTemplate()
        {
            try
            {
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
                mainPage.migrationPopup.Children.Clear();
                var templates = new LoadAllTemplatesViewModel(TemplateCategory.ColumnMappingTemplates, nameof(ColumnMappingView), false);
                templates.Load();
                mainPage.OnServerModelCoverVisible.Visibility = Visibility.Visible;
                mainPage.migrationPopup.Children.Insert(0, new LoadAllTemplatesView { DataContext = templates, Tag = DataContext });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ColumnMappingView), nameof(LoadTemplate), ex.Message);
            }
        }

        /// <summary>Offers the screen's rows to the template save dialog.</summary>
        public void SaveTemplate()
        {
            try
            {
                if (!(DataContext is ColumnMappingViewModel viewModel) || !viewModel.MappingFileColumns.Any())
                    return;
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
                mainPage.migrationPopup.Children.Clear();
                var saveAsTemplateView = new SaveAsTemplateView();
                saveAsTemplateView._columnMappingTemplateContent = viewModel.MappingFileColumns;
                saveAsTemplateView.Load(TemplateCategory.ColumnMappingTemplates, null, false);
                mainPage.OnServerModelCoverVisible.Visibility = Visibility.Visible;
                mainPage.migrationPopup.Children.Insert(0, saveAsTemplateView);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ColumnMappingView), nameof(SaveTemplate), ex.Message);
            }
        }

        /// <summary>Offers every row the default, file property and metadata file columns again.</summary>
        public void RefreshChildern(bool isRefresh, bool isFromFile, bool isFromNavigation, bool isSPColumnMapping)
        {
            if (DataContext is ColumnMappingViewModel viewModel)
                _ = viewModel.RefreshChildren();
        }
    }
}
