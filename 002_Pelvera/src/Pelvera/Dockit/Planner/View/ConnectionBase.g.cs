#pragma warning disable 1591

namespace Pelvera.Dockit.Planner.View {
    
    
    /// <summary>
    /// ConnectionBase
    /// </summary>
    public partial class ConnectionBase : System.Windows.Controls.Page {
        
        public ConnectionBase() {
            InitializeComponent();
        }
        
        public void Connect() {
            MainApp.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
            mainWindow.WindowFrame.Navigate(this);
            mainWindow._mainViewModel.ConnectSharePointAsync();
        }
        
        private void btnCloseX_Click(object sender, System.Windows.RoutedEventArgs e) {
            (System.Windows.Application.Current.MainWindow as MainApp.MainWindow).Close();
        }
        
        private void btnCloseX_MouseEnter(object sender, System.Windows.Input.MouseEventArgs e) {
            this.Cursor = System.Windows.Input.Cursors.Hand;
        }
        
        private void btnCloseX_MouseLeave(object sender, System.Windows.Input.MouseEventArgs e) {
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }
    }
}

#pragma warning restore 1591
