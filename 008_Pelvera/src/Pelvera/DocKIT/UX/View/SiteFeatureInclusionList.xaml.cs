using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The site features a project includes or excludes, one a line, as its list column and list
    /// view dialogs keep theirs.
    /// </summary>
    public partial class SiteFeatureInclusionList : UserControl
    {
        /// <summary>The include and exclude choices under the names the project details view sets them by.</summary>
        public RadioButton isInclusion_rdbtn => rdbInclude;
        public RadioButton isExclusion_rdbtn => RdbExcludeSiteFeature;

        public SiteFeatureInclusionList()
        {
            InitializeComponent();
        }

        private void rtbInclusionExclusion_TextChanged(object sender, TextChangedEventArgs e)
        {
            var viewModel = DataContext as SPElementsListViewModel;
            if (viewModel != null)
            {
                viewModel.InclusionExclusionList.SiteFeatureInlcusionListContent = rtbInclusionExclusion.Text;
            }
        }

        private void RdbExcludeSiteFeature_Click(object sender, RoutedEventArgs e)
        {
            var viewModel = DataContext as SPElementsListViewModel;
            if (viewModel != null)
            {
                viewModel.IncludeSiteFeature = false;
            }
        }

        private void rdbInclude_Click(object sender, RoutedEventArgs e)
        {
            var viewModel = DataContext as SPElementsListViewModel;
            if (viewModel != null)
            {
                viewModel.IncludeSiteFeature = true;
            }
        }
    }
}
