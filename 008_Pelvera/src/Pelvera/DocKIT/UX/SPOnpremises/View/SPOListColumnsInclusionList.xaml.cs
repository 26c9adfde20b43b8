/*
 * Code-behind that copies the column keyword text and the include or exclude radio choice from
 * this control into the SPElementsListViewModel set as its DataContext. Every handler casts
 * DataContext with as and does nothing when it is not that view model, so the control changes
 * nothing until a matching context is bound.
 */
#pragma warning disable CS1591

namespace Pelvera.DocKIT.UX.SPOnpremises.View
{
    /// <summary>
    /// Interaction logic for SPOListColumnsInclusionList.xaml
    /// </summary>
    public partial class SPOListColumnsInclusionList : System.Windows.Controls.UserControl
    {
        public SPOListColumnsInclusionList()
        {
            InitializeComponent();
        }

        private void InclusionListKeywordTextBox_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel spreadSheetListViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel;
            if (spreadSheetListViewModel != null)
            {
                // Each text change assigns the property twice, first an empty string and then the
                // box's whole current text, so anything reacting to the property sees both values
                // in that order.
                spreadSheetListViewModel.InclusionExclusionList.ListColumnsInclusionListContent = string.Empty;
                spreadSheetListViewModel.InclusionExclusionList.ListColumnsInclusionListContent = InclusionListKeywordTextBox.Text;
            }
        }

        private void excludeListRadioButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel spreadSheetListViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel;
            if (spreadSheetListViewModel != null)
            {
                // IncludeListColumns follows whichever radio button was clicked last: exclude sets
                // it false and include sets it true.
                spreadSheetListViewModel.IncludeListColumns = false;
            }
        }

        private void includeListRadioButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel spreadSheetListViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.SPElementsListViewModel;
            if (spreadSheetListViewModel != null)
            {
                spreadSheetListViewModel.IncludeListColumns = true;
            }
        }
    }
}
#pragma warning restore CS1591
