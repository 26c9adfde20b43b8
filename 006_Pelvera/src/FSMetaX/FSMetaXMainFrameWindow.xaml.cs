/*
 * Borderless main window that hosts a navigation frame. On load it hides the back button and shows
 * the source-folder and export-options page. Buttons swap pages or step back through the frame's
 * history, and handlers give dragging, minimizing and closing.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using Pelvera.SPArchiver.Core.Export;

namespace Pelvera.FSMetaX
{
    public partial class FSMetaXMainFrameWindow : Window
    {
        private XlsxMetadataExtractor _xlsxMetadataExtractor = new XlsxMetadataExtractor();
        public FSMetaXRequiredFileProperties _writeColumns;
        public FSMetaXMetaDataExport _fsMetaXDataExport;
        public FSMetaXMainFrameWindow()
        {
            InitializeComponent();
            // Registering this window as the application's main window lets handlers reach the
            // frame through Application.Current.MainWindow; the cast in FirstpageWindow_Click
            // depends on it.
            Application.Current.MainWindow = this;
        }


        private void FirstpageWindow_Click(object sender, RoutedEventArgs e)
        {
            // Each click builds a new page instance, so nothing entered on an earlier visit to
            // this page carries over.
            FSMetaXRequiredFileProperties firstPageWindow = new FSMetaXRequiredFileProperties();
            (Application.Current.MainWindow as FSMetaXMainFrameWindow).FSMetaXMetaDataExportName.Navigate(firstPageWindow);
        }
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {

            browseBack.Visibility = Visibility.Collapsed;
            FSMetaXSourceFolderAndExportOptions modeSelectionWindow = new FSMetaXSourceFolderAndExportOptions();
            FSMetaXMetaDataExportName.Navigate(modeSelectionWindow);
            GetJobDetails();
        }
        private void GetJobDetails()
        {
        }
         private void bdrMainWindow_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // DragMove needs the left mouse button held down, which this MouseLeftButtonDown
            // handler guarantees.
            this.DragMove();
        }
        private void btnCloseX_Click(object sender, RoutedEventArgs e)
        {
            Application.Current.MainWindow.Close();
        }

        private void browseBack_Click(object sender, RoutedEventArgs e)
        {
            // GoBack throws InvalidOperationException when the frame's journal has no earlier
            // entry.
            FSMetaXMetaDataExportName.NavigationService.GoBack();
        }
        private void btnMinimize_Click(object sender, RoutedEventArgs e)
        {
            this.WindowState = WindowState.Minimized;
        }
    }
}
