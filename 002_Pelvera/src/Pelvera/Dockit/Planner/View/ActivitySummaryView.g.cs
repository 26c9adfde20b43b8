#pragma warning disable 1591

using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using MainApp;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Pelvera.Dockit.Planner.ViewModel;

namespace Pelvera.Dockit.Planner.View {
    
    
    /// <summary>
    /// ActivitySummary
    /// </summary>
    public partial class ActivitySummaryView : Page {
        
        private const string ColumnsCategory = "Columns";
        
        private const string ContentTypesValue = "ContentTypes";
        
        private const string ContentTypesCategory = "Content Types";
        
        private const string FeaturesCategory = "Features";
        
        private const string TemplatesCategory = "Templates";
        
        private const string UsersCategory = "Users";
        
        private bool _isChanged;
        
        private string value = string.Empty;
        
        public ActivitySummaryView() {
            InitializeComponent();
        }
        
        private async void btnRefresh_Click(object sender, RoutedEventArgs e) {
            loadingPanel.Visibility = Visibility.Visible;
            await SelectedTab(tbActivity.SelectedIndex);
            loadingPanel.Visibility = Visibility.Collapsed;
        }
        
        private void txtsearch_TextChanged(object sender, TextChangedEventArgs e) {
        }
        
        private void btnBack_Click(object sender, RoutedEventArgs e) {
            try {
                MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
                mainWindow.WindowFrame.NavigationService.GoBack();
                mainWindow.btnViewResults.Visibility = Visibility.Visible;
            } catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ActivitySummaryView.btnBack_Click", "Navigation back failed: {0}", new string[] { ex.Message });
            }
        }
        
        private string GetSelectedCategory() {
            if (tbColumns.IsSelected) {
                return ColumnsCategory;
            }
            if (tbContentTypes.IsSelected) {
                return ContentTypesCategory;
            }
            if (tbFeatures.IsSelected) {
                return FeaturesCategory;
            }
            if (tbtemplates.IsSelected) {
                return TemplatesCategory;
            }
            if (tbUser.IsSelected) {
                return UsersCategory;
            }
            return null;
        }
        
        private async void GetTabResults(string tabValue, TabItem tabItem) {
            value = tabValue;
            MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
            await mainWindow._mainViewModel.ViewResultsAsync(value);
            SharePointConnectionViewModel viewModel = mainWindow._reportView.DataContext as SharePointConnectionViewModel;
            if (viewModel != null) {
                string category = GetSelectedCategory();
                if (category != null) {
                    viewModel.PreValidationResults = new ObservableCollection<ValidationReport>(
                        viewModel.PreValidationResults.Where(report => string.Equals(report.Category, category, StringComparison.InvariantCultureIgnoreCase)));
                }
                viewModel.TotalRows = viewModel.PreValidationResults.Count.ToString();
                this.DataContext = viewModel;
            }
            tabItem.Content = mainWindow._reportView;
        }
        
        private void LoadSelectedTab() {
            if (tbColumns.IsSelected) {
                GetTabResults(ColumnsCategory, tbColumns);
            } else if (tbContentTypes.IsSelected) {
                GetTabResults(ContentTypesValue, tbContentTypes);
            } else if (tbFeatures.IsSelected) {
                GetTabResults(FeaturesCategory, tbFeatures);
            } else if (tbtemplates.IsSelected) {
                GetTabResults(TemplatesCategory, tbtemplates);
            } else if (tbUser.IsSelected) {
                GetTabResults(UsersCategory, tbUser);
            }
        }
        
        private void tbActivity_SelectionChanged(object sender, SelectionChangedEventArgs e) {
            if (!_isChanged) {
                LoadSelectedTab();
            }
        }
        
        public async Task SelectedTab(int value) {
            LoadSelectedTab();
        }
    }
}

#pragma warning restore 1591
