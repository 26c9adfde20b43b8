/*
 * Code-behind for the on-premises uploading activity view, which starts uploads and shows usage
 * figures. On load it reads product statistics from an XML file in the common application data
 * folder, formats the consumed and allowed byte totals, and writes the text into the
 * ActivityViewModel held in DataContext. The start button reaches MainPage through the main
 * window's navigation frame and runs its upload command only when the command allows it. Resizing
 * the list spreads its width over the grid columns, and most handlers log or swallow exceptions
 * instead of letting them reach WPF.
 */
#pragma warning disable CS1591

using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Stats;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Constants = Pelvera.DocKIT.UX.ViewModel.Constants;

namespace Pelvera.DocKIT.UX.SPOnpremises.View
{
    /// <summary>
    /// Interaction logic for SPOnpremUploadingActivity.xaml
    /// </summary>
    public partial class SPOnpremUploadingActivity : UserControl
    {
        public SPOnpremUploadingActivity()
        {
            InitializeComponent();
        }

        private void SPOnpremUploadingActivity_Loaded(object sender, RoutedEventArgs e)
        {
            // Statistics are read on each Loaded event, so the figures match the file as it was
            // when the view was shown.
            UpdateUsageStatistics();
        }

        private void startMigration_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Any step of this cast chain can yield null; the resulting exception lands in the
                // empty catch below and the click then does nothing.
                MainPage mainPage = ((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).NavigationFrame.Content as MainPage);
                if (mainPage._mainViewModel != null && mainPage._mainViewModel.UploadFilesCommand.CanExecute(null))
                {
                    // The command runs only when CanExecute(null) is true, and Execute receives
                    // true rather than null as its argument.
                    mainPage._mainViewModel.UploadFilesCommand.Execute(true);
                }
            }
            catch
            { }
        }

        private void stopMigration_Click(object sender, RoutedEventArgs e)
        {
            MainPage mainPage = ((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).NavigationFrame.Content as MainPage);
            string destinationPath = string.Empty;
            if (mainPage._mainViewModel.SPConnectionViewModel != null)
            {
                if (mainPage._mainViewModel.SPConnectionViewModel.projectName != string.Empty)
                    destinationPath = mainPage._mainViewModel.SPConnectionViewModel.projectName;
            }
        }



        private void ComboBoxControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        #region private methods

        private void ListViewResize()
        {
            try
            {
                double itemRowWidth = MigrationActivitiesList.ActualWidth;
                // ActualWidth is 0 before the list is laid out, so columns keep their sizes until
                // a real width exists.
                if (itemRowWidth > 0)
                {
                    // Every column gets one sixth of the list width whatever the column count; a
                    // 900-pixel list gives each column 150 pixels.
                    for (int i = 0; i < (MigrationActivitiesList.View as GridView).Columns.Count; i++)
                    {
                        (MigrationActivitiesList.View as GridView).Columns[i].Width = itemRowWidth / 6;
                    }
                }

            }
            catch (Exception ex)
            {
                // Errors here, such as View not being a GridView, are logged with a fresh Guid and
                // not rethrown.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "SPOnpremUploadingActivity", "OpenActivityLog", new string[] { ex.Message });
            }
        }

        private void MigrationActivityListView_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            ListViewResize();
        }

        private void MigrationActivityListView_SizeChanged_1(object sender, SizeChangedEventArgs e)
        {
        }

        void UpdateUsageStatistics()
        {
            try
            {
                ActivityViewModel Obj = this.DataContext as ActivityViewModel;
                String filePath = Path.Combine(Core.Product.CommonApplicationDataFolderPath, Constants.ProductStatisticsFileName);
                ProductStatistics productStatistics = null;
                // A missing statistics file is not an error; a new ProductStatistics object is
                // used in its place.
                if (File.Exists(filePath))
                {
                    productStatistics = XmlSerializationManager<ProductStatistics>.DeserializeSecured(filePath);
                }
                else
                {
                    productStatistics = new ProductStatistics();
                }
                string _productStatistics = string.Empty;
                string _allowedDataConsumption = FileProperties.GetFileSizeFromBytes(productStatistics.TotalBytesConsumed);
                // The allowed total is formatted only when it is positive; otherwise
                // _productStatistics stays empty and the message shows consumption alone.
                if (productStatistics.TotalBytesAllowed > 0)
                {
                    _productStatistics = FileProperties.GetFileSizeFromBytes(productStatistics.TotalBytesAllowed);
                }
                if (_productStatistics != "")
                {
                    // Consumption text A and allowed text B produce A followed by Constants.Out
                    // followed by B.
                    Obj.UsageStatisticsMessage = _allowedDataConsumption + Constants.Out + _productStatistics;
                }
                else
                {
                    Obj.UsageStatisticsMessage = _allowedDataConsumption;

                }
                Obj.TotalDataConsumed = _allowedDataConsumption;
                // The four parts are concatenated directly, so any spacing comes from
                // Constants.Files and Constants.Folders.
                Obj.TotalFilesandFolders = productStatistics.TotalFiles + Constants.Files + productStatistics.TotalFolders + Constants.Folders;

            }
            catch (Exception ex)
            {
                // If DataContext is not an ActivityViewModel, Obj is null and the first assignment
                // throws; that and any read or deserialization error end here and are logged with
                // Guid.Empty.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPOnpremUploadingActivity", "UpdateUsageStatistics", new string[] { ex.Message });
            }
        }

        private void refreshFB2SP_Click(object sender, RoutedEventArgs e)
        {
            Topology.Refresh();
        }

        #endregion

    }
}
#pragma warning restore CS1591
