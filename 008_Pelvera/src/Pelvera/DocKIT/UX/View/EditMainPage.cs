using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The home menu's migration tile: it opens the migration work area (MainPage) in the main
    /// window's frame, where the screens look for it; the frame's journal leads back to the menu.
    /// </summary>
    public class EditMainPage : Page
    {
        public EditMainPage()
        {
            Loaded += (s, e) =>
            {
                if (Application.Current.MainWindow is DockitMigrator.MainWindow mainWindow)
                {
                    mainWindow.MainFrame.Navigate(new MainPage());
                }
            };
        }
    }
}
