/*
 * Handles the skip button by finding the main page through the application's main window. When a
 * SharePoint connection view model is present, its projectName is read into a local string, which
 * otherwise stays empty.
 */
#region Namespaces

using System;
using DockitMigrator;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;

#endregion

namespace Pelvera.DocKIT.UX.View
{
    public partial class MigrationStageDetails : UserControl
    {
        #region Constructors

        public MigrationStageDetails()
        {
            InitializeComponent();
        }

        #endregion

        #region Events

        #region ContentControl Events

        #region Skip Button

        private void btnSkip_Click(object sender, RoutedEventArgs e)
        {
            // Assumes the main window is a DockitMigrator.MainWindow whose View content is a
            // MainPage.
            MainPage mainpage = (Application.Current.MainWindow as DockitMigrator.MainWindow).View.Content as MainPage;
            String destination = String.Empty;
            if (mainpage._mainViewModel.SPConnectionViewModel != null)
            {
                destination = mainpage._mainViewModel.SPConnectionViewModel.projectName;
            }
        }

        #endregion

        #endregion

        #endregion
    }
}
