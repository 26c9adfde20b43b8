using System.Windows.Controls;

namespace DockitMigrator
{
    public partial class MainWindow
    {
        /// <summary>The one frame, under the name the OneDrive to OneDrive page reads.</summary>
        public Frame MainPageFrame => MainFrame;
    }
}
