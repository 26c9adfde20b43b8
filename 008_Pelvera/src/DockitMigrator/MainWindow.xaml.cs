using System.Windows;
using System.Windows.Controls;

namespace DockitMigrator
{
    /// <summary>
    /// The main window: one frame showing the home menu, whose tiles show their pages beside it.
    /// The screens reach the frame that shows the migration work area under several names: the
    /// menu's page area while the menu is shown, else the window's own frame.
    /// </summary>
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            InitializeComponent();
            RootFrame.Navigate(new System.Uri("/DockIT_Migrator;component/DockitMigrator/View/DMSHome/MainPage.xaml", System.UriKind.Relative));
        }

        public Frame MainFrame => (RootFrame.Content as global::DockitMigrator.View.DMSHome.MainPage)?.pageDisplayer ?? RootFrame;
        public Frame Navigation => MainFrame;
        public Frame mainFrame => MainFrame;
        public Frame fnw => MainFrame;
        public Frame pageFrame => MainFrame;
        public Frame PageFrame => MainFrame;
        public Frame mainWindowFrame => MainFrame;
        public Frame WindowPage => MainFrame;
        public Frame WindowFrame => MainFrame;
        public Frame pnlMigration => MainFrame;
        public Frame fraMain => MainFrame;
        public Frame View => MainFrame;
        public Frame MainNavigation => MainFrame;
        public Frame ContentFrame => MainFrame;
        public Frame hyperLinkFrame => MainFrame;
        public Frame NavigationFrame => MainFrame;
        public Frame CurrentPageFrame => MainFrame;
        public Frame ContentHolder => MainFrame;
        public Frame mWindow => MainFrame;
        public Frame frmNavigation => MainFrame;
        public Frame _RootContainer => MainFrame;
        public Frame DmsFrame => MainFrame;
        public Frame Pages => MainFrame;
        public Frame MigrationTabControl => MainFrame;
        public Frame InformationContainer => MainFrame;
        public Frame MainContainer => MainFrame;
        public Frame mainview => MainFrame;
        public Frame scStack => MainFrame;
        public Frame gdv => MainFrame;
    }
}
