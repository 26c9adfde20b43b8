namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class ExplorerViewModel
    {
        /// <summary>The main view model of the page the explorer is shown on, handed over when a site is connected.</summary>
        public MainViewModel mainViewModel;
    }
}
