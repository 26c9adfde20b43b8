using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class Explorer
    {
        /// <summary>The explorer's tabs under the name the batch screen switches them by.</summary>
        public TabControl txtCancel => ExplorerTabs;

        /// <summary>
        /// Takes the finished batch file's screen off the main page, where the source items view
        /// put it beside the explorer.
        /// </summary>
        public void ClearBatchFile()
        {
            if ((Application.Current.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is MainPage page)
            {
                page.ItemsToAddPanel.Children.Clear();
                page.AddingItemsToSPBorder.Visibility = Visibility.Collapsed;
            }
        }
    }
}
