/*
 * Code-behind for the upload activity view. It re-runs the upload through the main page's view
 * model, sizes the list view's columns evenly whenever the list is resized, and fills the usage
 * statistics on the ActivityViewModel set as DataContext. The statistics are read from a file in
 * the common application data folder when it exists, and otherwise from a fresh statistics object.
 * Errors from resizing and from the statistics update are logged instead of thrown.
 */
using Microsoft.SqlServer.Server;
using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Automation.Peers;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Shapes;
using DockitMigrator;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Stats;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for FSUploadingActivityView.xaml
    /// </summary>
    public partial class FSUploadingActivityView : UserControl
    {
        public FSUploadingActivityView()
        {
            this.InitializeComponent();
        }

        private void btnUploadAgain_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The main page is reached through the main window's navigation frame, and both
                // `as` casts yield null when the types differ.
                MainWindow _mainWindow = Application.Current.MainWindow as MainWindow;
                MainPage _dynamicPage = _mainWindow.NavigationFrame.Content as MainPage;
                // The upload runs only when the main view model exists and its command reports it
                // can execute, and it passes true as the command parameter.
                if (_dynamicPage._mainViewModel != null && _dynamicPage._mainViewModel.UploadFilesCommand.CanExecute(null))
                {
                    _dynamicPage._mainViewModel.UploadFilesCommand.Execute(true);
                }
            }
            catch { }
        }
       

        private void chkbox_Checked(object sender, RoutedEventArgs e)
        {
            MainWindow _mainWindow = Application.Current.MainWindow as MainWindow;
            MainPage _dynamicPage = _mainWindow.NavigationFrame.Content as MainPage;
            string project = string.Empty;
            if (_dynamicPage._mainViewModel.SPConnectionViewModel != null)
            {
                if (_dynamicPage._mainViewModel.SPConnectionViewModel.projectName != string.Empty)
                {
                }
            }
        }

        private void listviewConfiguration_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            ResizeGridViewColumn();
        }

        private void ResizeGridViewColumn()
        {
            try
            {
                //Resize columns
                double controlWidth = listviewConfiguration.ActualWidth;
                // ActualWidth is 0 before layout, and this guard keeps columns from being set to
                // zero width.
                if (controlWidth > 0)
                {
                    // Every column gets one sixth of the list width whatever the column count, so
                    // a 600-wide list gives 100 per column.
                    for (int i = 0; i < (listviewConfiguration.View as GridView).Columns.Count; i++)
                    {
                        (listviewConfiguration.View as GridView).Columns[i].Width = controlWidth / 6;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(),
                    "ResizeGridViewColumn", "ConfigurationPage", ex.Message);
            }
        }

        private void uploadRows_SizeChanged(object sender, SizeChangedEventArgs e)
        {
             
        }

        private void BtnEstimatedTime_Click(object sender, RoutedEventArgs e)
        {
            // Statistics are recomputed from disk on each click of the estimated-time button.
            UpdateStatics();
        }

        private void UpdateStatics()
        {
            try
            {
                // This is null if the DataContext is not an ActivityViewModel, and the first
                // property assignment then throws into the logging catch below.
                ActivityViewModel _fileUploadSummaryviewmodel = this.DataContext as ActivityViewModel;

                string filePath = System.IO.Path.Combine(Product.CommonApplicationDataFolderPath, ViewModel.Constants.ProductStatisticsFileName);

                ProductStatistics _productStatistics = null;

                // Without a statistics file, a new ProductStatistics supplies its default
                // counters, so consumed data is formatted from its initial value.
                if (File.Exists(filePath))
                {
                    _productStatistics = XmlSerializationManager<ProductStatistics>.DeserializeSecured(filePath);
                }
                else
                {
                    _productStatistics = new ProductStatistics();
                }

                string sizeAllowed = "";
                string totalDataConsumed = FileProperties.GetFileSizeFromBytes(_productStatistics.TotalBytesConsumed);

                // A TotalBytesAllowed of zero or less leaves sizeAllowed empty, and the message
                // then shows only the consumed amount.
                if (_productStatistics.TotalBytesAllowed > 0)
                    sizeAllowed = FileProperties.GetFileSizeFromBytes(_productStatistics.TotalBytesAllowed);

                // With a limit, the message reads consumed, a slash, then allowed, each formatted
                // by GetFileSizeFromBytes.
                if (sizeAllowed != "")
                    _fileUploadSummaryviewmodel.UsageStatisticsMessage = string.Concat(
                        totalDataConsumed, @" / ", sizeAllowed);
                else
                    _fileUploadSummaryviewmodel.UsageStatisticsMessage = totalDataConsumed;
                _fileUploadSummaryviewmodel.TotalDataConsumed = totalDataConsumed;

                _fileUploadSummaryviewmodel.TotalFilesandFolders = _productStatistics.TotalFiles + F.one + _productStatistics.TotalFolders + F.mtp;


            }
            catch (Exception ex)
            {
                // These errors are logged with Guid.Empty, while the resize errors above get a
                // fresh Guid for each entry.
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                    "UpdateStatics", "FilesUploadSummaryView", ex.Message);
            }
        }

    }
}
