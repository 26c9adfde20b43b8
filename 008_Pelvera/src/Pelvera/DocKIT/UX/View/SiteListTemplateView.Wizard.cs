using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The site and list template screen as the SharePoint job wizard's mapping page drives it.</summary>
    public partial class SiteListTemplateView
    {
        public void LoadTemplates()
        {
            bttnLoadTemplate_Click(this, null);
        }

        public void SaveTemplate()
        {
            bttnSaveTemplate_Click(this, null);
        }

        /// <summary>Reads the templates of both sites again and shows the rows anew.</summary>
        public void Refresh()
        {
            if (DataContext is SiteListTemplateViewModel viewModel)
            {
                viewModel.SourceChildrenItems.Clear();
                viewModel.TargetChildrenItems.Clear();
                _ = viewModel.EnumurateSourceChildren(null);
            }
            CollectionViewSourceRefresh();
        }
    }
}
