/*
 * Sets up the file-share explorer once the host has assigned the main view model. Load creates a
 * fresh list view model and links it to the shared main view model and to a new breadcrumb item.
 * It then hands both the breadcrumb and the view model to the embedded list control. Any exception
 * during set-up is logged rather than rethrown.
 */
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for FileShareExplorer.xaml
    /// </summary>
    public partial class FileShareExplorer : UserControl
    {
        #region Public Fields

        /// <summary>
        /// Holds the view model made by the latest Load; it stays null until Load succeeds that
        /// far.
        /// </summary>
        public FileShareListViewModel _fileShareVM;

        /// <summary>
        /// Represents mainviewmodel instance.
        /// </summary>
        public MainViewModel _mainViewModel;

        /// <summary>The explorer's list, under the name the batch panel reads it by.</summary>
        public FileShareListView ListView => FileShareListViewControl;

        #endregion Public Fields

        #region Public Methods

        public FileShareExplorer()
        {
            InitializeComponent();
        }

        /// <summary>
        /// _mainViewModel must be assigned first: if it is null, reading its settings throws, the
        /// error is only logged, and the list control is left unbound.
        /// </summary>
        public void Load()
        {
            try //To catch file system exception or may be a network connection issue
            {
                FileShareListViewModel fileShareVM = new FileShareListViewModel();
                FileShareBreadCrumb.DataContext = new BreadCrumbTreeItem();
                fileShareVM.MainViewModel = _mainViewModel;
                _fileShareVM = fileShareVM;
                (FileShareBreadCrumb.DataContext as BreadCrumbTreeItem).FileShareVM = fileShareVM;
                FileShareBreadCrumb.Load();
                // The explore link is hidden for document-library-with-files-and-folders and list
                // migration jobs, and shown for every other job type.
                if (this._mainViewModel._settings.MigrationJobType == JobType.DocumentLibraryWithFilesAndFolders ||
                    this._mainViewModel._settings.MigrationJobType == JobType.ListMigration)
                {
                    FileShareListViewControl.btnExploreSiteAndListHyperlink.Visibility = Visibility.Collapsed;
                }
                else
                {
                    FileShareListViewControl.btnExploreSiteAndListHyperlink.Visibility = Visibility.Visible;
                }
                // The list control shares the breadcrumb loaded above, which points at the same
                // view model it is bound to next.
                FileShareListViewControl.FileShareBreadCrumb = FileShareBreadCrumb;
                FileShareListViewControl.DataContext = fileShareVM;
            }
            catch (System.Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, StringConstants.ConnectionManage,
                    StringConstants.SourceDirectoryExists, ex.Message);
            }
        }

        #endregion Public Methods
    }
}
