using System;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using System.IO;
using Pelvera.DocKIT.Core.Logging;

namespace ListMetadataCollator.View {
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window {
        internal SPConnectionPageView _spConnectionPage;
        internal ExportView _exportPage;
        internal StatusPageView _statusPageView;
        internal ListMetadataCollatorSettings _settings;
        internal CancellationTokenSource _cts = new CancellationTokenSource();
        private string _tempFolderPath = String.Empty;

        public MainWindow(string tempFolderPath) {
            InitializeComponent();
            _tempFolderPath = tempFolderPath;
        }

        public string TempFolderPath { 
            get { return _tempFolderPath; } 
        }

        /// <summary>
        /// Occurs when Main window is loaded
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e) {
            _spConnectionPage = new SPConnectionPageView(_tempFolderPath);
            _settings = new ListMetadataCollatorSettings();
            ConnectionFrame.Navigate(_spConnectionPage);
            // The shared data folder is set after the connection page is created and navigated to,
            // so that page's constructor must not depend on CommonUserDataFolderPath.
            ListMetadataCollatorSettings.CommonUserDataFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), ListMetadataCollator.Properties.Resources.CompanyName);
            // Loaded runs after the constructor, so Application.Current.MainWindow points here
            // only once the window has been shown; code that reads it earlier may still get a
            // different window.
            Application.Current.MainWindow = this;
        }

        #region Move And Minimize,Maximize,Close Window
        /// <summary>
        /// Occurs when user clicks the back button
        /// </summary>
        private void browseBack_Click(object sender, RoutedEventArgs e) {
            try {
                // GoBack throws when the frame has no back entry, for example on the first page;
                // the error is logged and the window stays where it is.
                this.ConnectionFrame.NavigationService.GoBack();
            }
            catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, ListMetadataCollator.Properties.Resources.CategoryName, ListMetadataCollator.Properties.Resources.WriteInfo, ex.Message);
            }
        }

        /// <summary>
        /// Occurs when left click is down on Main window
        /// </summary>
        private void bdrMainWindow_MouseLeftButtonDown(object sender, MouseButtonEventArgs e) {
            // DragMove stands in for the title bar that WindowStyle None removes, and must only be
            // called while the left button is held down.
            DragMove();
        }

        /// <summary>
        /// Occurs when user clicks on the Minimize the Main window
        /// </summary>
        private void btnMinimize_Click(object sender, RoutedEventArgs e) {
            // Only a normal window is minimized; with ResizeMode NoResize no other state is
            // expected here.
            if (WindowState == WindowState.Normal) {
                WindowState = WindowState.Minimized;
            }            
        }

        /// <summary>
        /// Occurs when user clicks on the Close the Main window
        /// </summary>
        private void btnCloseX_Click(object sender, RoutedEventArgs e) {
            Close();
        }
        #endregion Move And Minimize,Maximize,Close Window
    }
}
