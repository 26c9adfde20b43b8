/*
 * Code-behind with two handlers. The upload button reaches the MainPage shown in the main window's
 * frame and runs its view model's UploadFilesCommand when the command allows it. The refresh
 * handler redraws the Topology element.
 */
using System.Web;
using System.Windows;
using System.Windows.Controls;
using DockitMigrator;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.UX.View
{
    public partial class FSMigrationActivity
    {
        #region Constructors
        public FSMigrationActivity()
        {
            InitializeComponent();
        }
        #endregion

        #region Events
        private void UploadButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // This needs MainFrame to be showing a MainPage; otherwise mainPage is null, the
                // next line throws, and the empty catch below turns the click into a no-op.
                MainPage mainPage = (((MainWindow)Application.Current.MainWindow).MainFrame.Content) as MainPage;
                if (mainPage._mainViewModel != null && mainPage._mainViewModel.UploadFilesCommand.CanExecute(null))
                {
                    // CanExecute is checked with null, but Execute receives true as its parameter.
                    mainPage._mainViewModel.UploadFilesCommand.Execute(true);
                }
            }
            catch
            { }

        }

        private void RefreshTopology(object sender, RoutedEventArgs e)
        {
            Topology.Refresh();
        }
        #endregion
    }
}
