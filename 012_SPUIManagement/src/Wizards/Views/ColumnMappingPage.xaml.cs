/*
 * Hosts a column-mapping editor inside a wizard page and keeps it tied to the main window's shared
 * ColumnMappingViewModel. Each Loaded event runs Load, which builds a fresh ColumnMappingView,
 * binds it to the shared view model (or creates one), fills rows only when the model has none, and
 * registers the view with the host MovingPage. Validate, SaveAsTemplate, LoadTemplates,
 * SaveTemplate and Refresh then act on whatever view Load last built, so they expect Load to have
 * run first. The MovingPage passed in is shared state: this page writes its SPSave, ColumnMapping,
 * DialogBorder and right-pane content.
 */
using DMSHome.Pages;
using Home = DMSHome.Pages.Home;
using DockitMigrator;
using SPUIManagement.Dialogs;
using SPUIManagement.SPUIPage;
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Application = System.Windows.Application;
namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for ColumnMappingPage.xaml
    /// </summary>
    public partial class ColumnMappingPage : Page
    {
        /// <summary>
        /// The constructor replaces this default instance, so every member works on the caller's
        /// MovingPage.
        /// </summary>
        private MovingPage _movingPage = new MovingPage();
        string _templateName = "";
        /// <summary>
        /// Load swaps in a new view each time, so this instance only serves calls made before the
        /// first load.
        /// </summary>
        ColumnMappingView columnMappingView = new ColumnMappingView();
        public ColumnMappingPage(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
        }

        private void btnColumnName_Click(object sender, RoutedEventArgs e)
        {
        }


        private void ListBox_KeyDown(object sender, RoutedEventArgs e)
        {
        }

        private void btnLoadAs_Click(object sender, RoutedEventArgs e)
        {
            LoadAllTemplatePage loadAllTemplateWindow = new LoadAllTemplatePage();
            // The template list does not open in a window of its own: the host's dialog border is
            // shown and the list goes into the host's right pane.
            _movingPage.DialogBorder.Visibility = Visibility.Visible;
            _movingPage.grdBatchViewRightPane.Content = loadAllTemplateWindow;
        }

        private void btnSaveAs_Click(object sender, RoutedEventArgs e)
        {
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
        }

        private void Button_Click_1(object sender, RoutedEventArgs e)
        {
        }

        private void txtbxSourceColumn_TextChanged(object sender, TextChangedEventArgs e)
        {
        }

        /// <summary>
        /// Only the last mapping row is checked. Trimmed source and target must be both empty or
        /// both filled, and then the result comes from CheckDuplicates. For example, target "Title"
        /// with source "  " trims to one empty side, so an error is shown and false is returned.
        /// With no rows, or with a DataContext that is not a ColumnMappingViewModel, the result
        /// stays true.
        /// </summary>
        public bool Validate()
        {
            bool result = true;
            if (columnMappingView != null)
            {
                ColumnMappingViewModel column = columnMappingView.DataContext as ColumnMappingViewModel;
                if (column != null)
                {
                    if (column.MappingFileColumns.Count > 0)
                    {
                        if ((column.MappingFileColumns[column.MappingFileColumns.Count - 1].TargetColumn.Trim().Equals(string.Empty) &&
                            column.MappingFileColumns[column.MappingFileColumns.Count - 1].SourceColumn.Trim().Equals(string.Empty)) || (
                            (!string.IsNullOrEmpty(column.MappingFileColumns[column.MappingFileColumns.Count - 1].TargetColumn.Trim())) && (!string.IsNullOrEmpty(column.MappingFileColumns[column.MappingFileColumns.Count - 1].SourceColumn.Trim()))))
                        {
                            column.ErrorMsgVisibility = System.Windows.Visibility.Collapsed;
                            result = true;
                            // The true set just above is overwritten, so a passing row still fails
                            // when the view model finds duplicates.
                            result = column.CheckDuplicates();
                        }
                        else
                        {
                            SharePointOnlineItemsViewModel.DisplayValidationErrorMsg("Please enter both the source and the target column.", 0);
                            result = false;
                        }
                    }
                }
            }
            else
            {
                // With no view, the result follows the error text block: valid only while it is
                // collapsed.
                if (ColumnErrTxtBlk.Visibility == Visibility.Collapsed)
                {
                    result = true;
                }
                else
                {
                    result = false;
                }
            }
            return result;
        }

        public void Save()
        {
            ColumnMappingViewModel column = columnMappingView.DataContext as ColumnMappingViewModel;
        }

        /// <summary>
        /// Returns true only when rows exist and the save call returns without throwing. Any
        /// exception is caught and gives false.
        /// </summary>
        public bool SaveAsTemplate(string templateName)
        {
            bool isSaved = false;
            try
            {
                ColumnMappingViewModel column = columnMappingView.DataContext as ColumnMappingViewModel;
                if (column != null)
                {
                    if (column.MappingFileColumns.Count > 0)
                    {
                        column.SaveAsSPColumnMappingTemlate(templateName);
                        isSaved = true;
                    }
                }
            }
            catch (Exception)
            {
            }
            return isSaved;
        }

        /// <summary>
        /// WPF can raise Loaded again each time the page re-enters the visual tree, so Load, and
        /// with it a new view, runs on every such event.
        /// </summary>
        private void ColumnMappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            Load();
        }


        /// <summary>
        /// A new view is built on every load, but its view model is shared through the main view
        /// model, so rows survive leaving and returning to the page. Any exception is shown, and
        /// can leave the frame without the mapping view.
        /// </summary>
        public void Load()
        {
            try
            {
                // Tells the host that a save now targets the column-mapping step.
                _movingPage.SPSave = SavePage.ColumnMapping;
                // This assumes the main window is a MainWindow whose navigation content is Home.
                // Otherwise the cast yields null and the catch below shows the error.
                var _mainViewModel = ((System.Windows.Application.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel;
                columnMappingView = new ColumnMappingView();
                this.columnMappingView.DataContext = null;
                // Hands the host page to the main view model so the shared column model can reach
                // it.
                _mainViewModel.MovingPage = _movingPage;
                // Reusing the existing model is what keeps rows across visits, but its settings
                // and flags are still refreshed from the main view model and task settings on
                // every load.
                if (_mainViewModel.ColumnMappingViewModel != null)
                {
                    _mainViewModel.ColumnMappingViewModel.IsSPColumnMapping = true;
                    _mainViewModel.ColumnMappingViewModel.O365Visibility = Visibility.Collapsed;
                    columnMappingView.DataContext = _mainViewModel.ColumnMappingViewModel;
                    _mainViewModel.ColumnMappingViewModel._projectSettings = _mainViewModel._settings;
                    _mainViewModel.ColumnMappingViewModel._taskSettings = _mainViewModel.DockitTaskSettings;
                    _mainViewModel.ColumnMappingViewModel._doesPropertyLoadNeeded = false;
                    _mainViewModel.ColumnMappingViewModel._FilePropertyVisibility = Visibility.Collapsed;
                    _mainViewModel.ColumnMappingViewModel.MetadataTableColumns = _movingPage.TaskSettings.Lookup.ContentTable;
                    if (string.IsNullOrEmpty(_movingPage.TaskSettings.Lookup.ColumnMappingTemplate))
                    {
                        // Rows are fetched only when the model is empty, so returning to the page
                        // never overwrites edited rows.
                        if (_mainViewModel.ColumnMappingViewModel.MappingFileColumns.Count == 0)
                        {
                            _mainViewModel.ColumnMappingViewModel.CheckAvailabiltyMetadataFileColumns(true, true, false, false, false, true);
                        }
                    }
                    else
                    {
                        // With a template named in the lookup settings, an empty model is filled
                        // from that template instead of from the metadata file columns.
                        if (_mainViewModel.ColumnMappingViewModel.MappingFileColumns.Count == 0)
                        {
                            _mainViewModel.ColumnMappingViewModel.LoadColumnMappingFilesValuesAsync(_movingPage.TaskSettings.Lookup.ColumnMappingTemplate, true, false);
                        }
                    }

                }
                else
                {
                    // The first visit creates the model, stores it on the main view model for
                    // later visits, and binds it to the view in one assignment.
                    columnMappingView.DataContext = _mainViewModel.ColumnMappingViewModel = new ColumnMappingViewModel(_mainViewModel._settings, null) { O365Visibility = Visibility.Collapsed };
                    _mainViewModel.ColumnMappingViewModel.IsSPColumnMapping = true;
                    _mainViewModel.ColumnMappingViewModel._projectSettings = _mainViewModel._settings;
                    _mainViewModel.ColumnMappingViewModel.CheckAvailabiltyMetadataFileColumns(true, true, false, false, false, true);
                }
                // The new view goes into the frame and is registered on the host. The page shares
                // the same model, so its own bindings see the rows being edited.
                MFrame.Content = columnMappingView;
                _movingPage.ColumnMapping = columnMappingView;
                this.DataContext = _mainViewModel.ColumnMappingViewModel;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        public void SaveTemplateSettings()
        {
            // This relies on Load having given the view a ColumnMappingViewModel; otherwise the
            // as-cast yields null.
            foreach (var item in (columnMappingView.DataContext as ColumnMappingViewModel).MappingFileColumns)
            {
                string source = item.SourceColumn;
                string destination = item.TargetColumn;
                if (item.AlternateValue != string.Empty)
                {
                    string alternateColumn = item.AlternateValue;
                }
            }
        }

        public void LoadTemplates()
        {
            // LoadTemplates, SaveTemplate and Refresh delegate to the view built by the latest
            // Load.
            columnMappingView.LoadTemplate();
        }
        public void SaveTemplate()
        {
            columnMappingView.SaveTemplate();
        }

        public void Refresh()
        {
            columnMappingView.RefreshChildern(false, false, false, true);
        }
    }
}
