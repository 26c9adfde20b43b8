/*
 * Code-behind that loads its markup in the constructor and, at construction, caches the
 * application's main window as MainWindow in a field, which is null if the window is another type.
 */
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class FSListView 
    {
        #region Variables
        private DockitMigrator.MainWindow _mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
        #endregion Variables

        #region Constructors
        public FSListView()
        {
            InitializeComponent();
        }
        #endregion Constructors 
    }
}
