/*
 * Drives a batch-mode panel that previews one sheet of a batch spreadsheet and starts an import
 * from it. A click on a sheet tile stores that sheet on the view model and calls LoadItems.
 * LoadItems checks the file's columns, reads the sheet through MetadataFile and passes the
 * resulting DataTable to LoadGridViews, which builds the grid on the UI dispatcher. The import
 * button runs TriggerImportJob, which gets a SharePoint online context from SPOnelineContext or
 * connects first, then puts a new BatchModeView on the main page. Most work reads and writes the
 * BatchModeContentViewModel held in DataContext, so loading does nothing unless that is the
 * DataContext.
 */
using Pelvera.DocKIT.UX.BatchMode.Model;
using Pelvera.DocKIT.UX.BatchMode.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using DockitMigrator;
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using System.Collections.Generic;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.UX.BatchMode.View
{
    /// <summary>
    /// Interaction logic for BatchModeContentView.xaml
    /// </summary>
    public partial class BatchModeContentView : UserControl
    {

        public BatchModeContentView()
        {
            InitializeComponent();
        }

        private void Border_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

            // The clicked border carries its sheet's BatchModeModel in Tag; the list view is
            // emptied before the model is checked, so the previous sheet's grid disappears even
            // when the tag holds no model.
            if (sender is Border border)
            {
                var batchModeModel = border.Tag as BatchModeModel;
                // Setting Style to null first makes WPF apply the style afresh even when
                // FindResource returns the same instance again.
                BatchModeItemsListView.Style = null;
                BatchModeItemsListView.Style = FindResource(StyleNames.s_BatchModeItemsView) as Style;
                BatchModeItemsListView.BorderThickness = new Thickness(0);
                BatchModeItemsListView.View = null;
                BatchModeItemsListView.ItemsSource = null;

                if (batchModeModel != null && DataContext is BatchModeContentViewModel viewModel)
                {
                    // The sheet name must be stored before LoadItems, which reads
                    // SelectedSheetName both to mount the sheet and to name it in MetadataFile.
                    viewModel.SelectedSheetName = batchModeModel.SheetName;

                    LoadItems();
                }
            }
        }

        /// <summary>
        /// Yields true only when DataContext is the view model and its own column check passes; it
        /// yields false for any other DataContext or when the check throws, and the exception is
        /// logged.
        /// </summary>
        private async Task<bool> HasFileContainsValidColums()
        {
            bool hasValidColumns = false;
            try
            {
                if (DataContext is BatchModeContentViewModel viewModel)
                {
                    hasValidColumns = true;
                    bool isValid = await viewModel.HasFileContainsValidColums();

                    if (!isValid)
                    {
                        hasValidColumns = false;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorConstants.BatchModeContentView, ErrorConstants.HasFileContainsValidColums, ex.Message);
            }
            return hasValidColumns;
        }

        /// <summary>
        /// Being async void, callers cannot await it or see its errors, so every failure is caught
        /// and logged here and the grid is left as it was.
        /// </summary>
        public async void LoadItems()
        {
            try
            {
                if (await this.HasFileContainsValidColums())
                {
                    var viewModel = DataContext as BatchModeContentViewModel;

                    if (viewModel != null)
                    {
                        string metaDataFile = viewModel.BatchFileUrl;

                        // TotalItems becomes the row count to load; a value that Convert.ToInt32
                        // rejects throws, is logged below, and nothing is loaded.
                        var batchValue = Convert.ToInt32(viewModel.TotalItems);
                        var metaDataFileObj = new MetadataFile(metaDataFile);

                        metaDataFileObj.SheetName = viewModel.SelectedSheetName;
                        // Reading starts at row index 1 with pagination off and asks for
                        // batchValue rows, for example 250 rows when TotalItems is 250.
                        metaDataFileObj.RowIndex = 1;
                        metaDataFileObj.IsPagination = false;
                        metaDataFileObj.NoOfRowsCount = batchValue;
                        // ConfigureAwait(false) lets the code after this await continue off the UI
                        // thread, which is why LoadGridViews goes through the dispatcher to touch
                        // the list view.
                        await Task.WhenAll(metaDataFileObj.MountAsync(viewModel.SelectedSheetName)).ConfigureAwait(false);

                        if (metaDataFileObj.Content != null)
                        {
                            string columnCount = metaDataFileObj.Content.Columns.Count.ToString();
                            await LoadGridViews(metaDataFileObj.Content);
                            // The field count covers every column in the sheet, not only the few
                            // shown in the grid; 250 items and 12 columns give "Total Items : 250
                            // & Total Fields :12".
                            viewModel.TotalItemsBatchContentText = string.Format("Total Items : {0} & Total Fields :{1}", batchValue, columnCount);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorConstants.BatchModeContentView, ErrorConstants.LoadItems, ex.Message);
            }
        }

        /// <summary>
        /// Awaiting the DispatcherOperation returned by BeginInvoke makes the caller wait until the
        /// grid has been rebuilt on the UI thread.
        /// </summary>
        private async Task LoadGridViews(DataTable dt)
        {
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    BatchModeItemsListView.Style = null;
                    BatchModeItemsListView.Style = FindResource(StyleNames.s_BatchModeItemsView) as Style;
                    BatchModeItemsListView.BorderThickness = new Thickness(0);

                    BatchModeItemsListView.View = null;
                    BatchModeItemsListView.ItemsSource = null;

                    GridView gridView = new GridView();

                    // Only the "DocKIT Status", "DocKIT ID" and "BatchId" columns, matched
                    // ignoring case, become grid columns; if none match, the grid has no columns
                    // but still gets the rows.
                    var dataColumns = dt.Columns
                    .Cast<DataColumn>()
                    .Where(column => string.Equals(column.ColumnName, "DocKIT Status", StringComparison.InvariantCultureIgnoreCase)
                    || string.Equals(column.ColumnName, "DocKIT ID", StringComparison.InvariantCultureIgnoreCase)
                    || string.Equals(column.ColumnName, "BatchId", StringComparison.InvariantCultureIgnoreCase));

                    foreach (DataColumn column in dataColumns)
                    {
                        try
                        {
                            // A width of NaN makes the column size to its content, and the binding
                            // path is the column name, resolved against each DataRowView.
                            gridView.Columns.Add(new GridViewColumn { Header = column.ColumnName, Width = Double.NaN, DisplayMemberBinding = new Binding(column.ColumnName) });
                        }
                        catch (Exception ex)
                        {
                            // A column that fails to add is logged with its name and skipped, so
                            // the remaining columns still appear.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorConstants.BatchModeContentView, ErrorConstants.LoadGridViews, "COLUMN ERROR", column.ColumnName, ex.Message);
                        }
                    }

                    BatchModeItemsListView.View = gridView;
                    // The DataTable's DefaultView supplies DataRowView items that the column-name
                    // bindings above can read.
                    BatchModeItemsListView.ItemsSource = dt.DefaultView;

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorConstants.BatchModeContentView, ErrorConstants.LoadGridViews, ex.Message);
                }
            }));
        }

        private void ImportBtn_Click(object sender, RoutedEventArgs e)
        {
            TriggerImportJob();
        }

        /// <summary>
        /// True only for an existing path that is not a directory and whose extension equals either
        /// Excel constant, ignoring case.
        /// </summary>
        private bool ValidateBatchFile(string filePath)
        {
            FileSystemInfoCache fileSystemInfoCache = new FileSystemInfoCache(filePath, FileAttributes.Normal);

            return fileSystemInfoCache.Exists && !fileSystemInfoCache.IsDirectory && (string.Equals(fileSystemInfoCache.Extension, FileConstants.S_EXCEL_EXTENSION, StringComparison.InvariantCultureIgnoreCase) || string.Equals(fileSystemInfoCache.Extension, FileConstants.S_EXCEL_MACRO_EXTENSION, StringComparison.InvariantCultureIgnoreCase));
        }

        /// <summary>
        /// Async void like LoadItems, so every failure, including a main window that is not a
        /// MainWindow hosting a MainPage, is caught and logged.
        /// </summary>
        private async void TriggerImportJob()
        {
            try
            {
                var _mainpage = ((App.Current.MainWindow as MainWindow).MainFrame.Content as MainPage);
                var viewModel = this.DataContext as BatchModeContentViewModel;

                // Any pending error message on the view model stops the import before a connection
                // is attempted.
                if (!string.IsNullOrWhiteSpace(viewModel.ErrorMsg))
                {
                    return;
                }

                // When no site context exists yet, the user is asked to connect once, and the
                // lookup is then repeated; with no explorer view yet, the project's target site is
                // connected directly. If the connection fails, nothing happens.
                var onlineContext = SPOnelineContext();

                if (onlineContext == null && _mainpage._mainViewModel.ExplorerView == null)
                {
                    onlineContext = await ExplorerConnection.ConnectTargetAsync(_mainpage._mainViewModel._settings);
                }
                else if (onlineContext == null)
                {
                    bool isContextAvailable = await _mainpage._mainViewModel.ExplorerView.ConnectWithEditModeAsync();

                    if (isContextAvailable)
                    {
                        onlineContext = SPOnelineContext();
                    }
                }

                if (onlineContext != null)
                {
                    // Once a context exists, the button area is shown and the main grid emptied so
                    // the batch view becomes its only child.
                    _mainpage.BtnParentGrid.Visibility = Visibility.Visible;

                    if (_mainpage.MainGrid.Children.Count > 0)
                    {
                        _mainpage.MainGrid.Children.Clear();
                    }

                    BatchModeView batchModeView = new BatchModeView();
                    // The new view model receives the context in its constructor and again in
                    // _SPOnlinecontext, along with the file, sheet, site URL and main view model.
                    BatchModeViewModel vm = new BatchModeViewModel(onlineContext);
                    batchModeView.DataContext = vm;

                    if (ValidateBatchFile(viewModel.BatchFileUrl))
                    {
                        vm.BatchFileUrl = viewModel.BatchFileUrl;
                        vm._mainViewModel = _mainpage._mainViewModel;
                        vm._sharePointUsers = new List<SharePointItemModel>();
                        vm._SPOnlinecontext = onlineContext;
                        vm.SiteUrl = _mainpage._mainViewModel._settings.Url;
                        vm.SelectedSheetName = viewModel.SelectedSheetName;
                        // LoadBySheets runs only after the fields above are set, and the view is
                        // inserted at index 0 afterwards.
                        vm.LoadBySheets();
                        _mainpage.MainGrid.Children.Insert(0, batchModeView);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), ErrorConstants.Error, ErrorConstants.TriggerImportJob, ex.Message);
            }
        }

        /// <summary>
        /// Returns the current online context of the explorer's list view model when the explorer's
        /// right grid starts with a SharePointExplorer; it returns null when that child is another
        /// type, when no explorer view exists, or when an exception is logged.
        /// </summary>
        private SPOnlineClaimsContext SPOnelineContext()
        {
            try
            {
                var mainPage = (App.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
                if (mainPage._mainViewModel.ExplorerView != null)
                {
                    // Children[0] throws on an empty grid; the exception is caught below and null
                    // is returned.
                    var _sharepointexp = mainPage._mainViewModel.ExplorerView.RightMainGrid.Children[0] as SharePointExplorer;
                    if (_sharepointexp != null)
                    {
                        var _currentExpSPListViewModel = _sharepointexp.SharePointExplorerList.DataContext as SharePointExplorerListViewModel;
                        return _currentExpSPListViewModel._currentOnlineContext;
                    }
                }
                else
                {
                    // With no explorer view, the dirty flag is cleared and the login prompt
                    // message is shown before null is returned.
                    SharePointOnlineItemsViewModel._isDirty = false;
                    SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(UIResourceIDNames.S_LOGIN_BEFORE_CLICK_THE_SEARCH);
                    return null;
                }
            }
            catch (System.Exception ex)
            {

                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), ErrorConstants.Error, ErrorConstants.SPOnelineContext, ex.Message);
            }
            return null;
        }
    }
}
