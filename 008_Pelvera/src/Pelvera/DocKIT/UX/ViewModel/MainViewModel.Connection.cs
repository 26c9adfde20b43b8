namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The connection panel's view model.</summary>
        public SPConnectionPanelViewModel SPConnectionViewModel { get; set; }
    }
}
