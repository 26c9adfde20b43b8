/*
 * Forwards a click on the upload-files button to the main page's view model. UploadFilesCommand
 * runs with false as its parameter, but only when the command reports it can execute with a null
 * parameter.
 */
#region Namespaces

using DockitMigrator;
using System.Windows;
using System.Windows.Controls;

#endregion

namespace Pelvera.DocKIT.UX.View
{
    public partial class MigrationIcons : UserControl
    {
        #region Constructors

        public MigrationIcons()
        {
            InitializeComponent();
        }

        #endregion

        #region Events

        #region ContentControl Events

        #region UploadFiles Button

        private void btnUploadFiles_Click(object sender, RoutedEventArgs e)
        {
            MainPage mainpage = (Application.Current.MainWindow as DockitMigrator.MainWindow).View.Content as MainPage;
            if (mainpage._mainViewModel.UploadFilesCommand.CanExecute(null))
            {
                mainpage._mainViewModel.UploadFilesCommand.Execute(false);
            }
        }

        #endregion

        #endregion

        #endregion
    }
}
