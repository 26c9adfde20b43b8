/*
 * Code-behind that forwards the view keyword text and the include or exclude radio choice to the
 * SPElementsListViewModel held in DataContext. Each handler uses an as cast and skips its work
 * when the context is missing or of another type.
 */
#pragma warning disable CS1591

namespace Pelvera.DocKIT.UX.SPOnpremises.View
{
    /// <summary>
    /// Interaction logic for SPOListViewsInclusionList.xaml
    /// </summary>
    public partial class SPOListViewsInclusionList : System.Windows.Controls.UserControl
    {
        public SPOListViewsInclusionList()
        {
            InitializeComponent();
        }

        private void InclusionListKeywordTextBox_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel spreadSheetListViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel;
            if (spreadSheetListViewModel != null)
            {
                // The property is cleared and then set to the full text of the box on every
                // change, so it briefly holds an empty string before the new keywords arrive.
                spreadSheetListViewModel.InclusionExclusionList.ListViewsInclusionListContent = string.Empty;
                spreadSheetListViewModel.InclusionExclusionList.ListViewsInclusionListContent = InclusionListKeywordTextBox.Text;
            }
        }

        private void excludeListRadioButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel spreadSheetListViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel;
            if (spreadSheetListViewModel != null)
            {
                // includeListViews is written directly and set false here; the include handler
                // below sets it true, so the last click decides its value.
                spreadSheetListViewModel.includeListViews = false;
            }
        }

        private void includeListRadioButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel spreadSheetListViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel;
            if (spreadSheetListViewModel != null)
            {
                spreadSheetListViewModel.includeListViews = true;
            }
        }
    }
}
#pragma warning restore CS1591
