namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The connection panel's view model and the connection details shown after it.</summary>
        public SPConnectionViewModel SPConnectionViewModel { get; set; }
        public ConnectionDetailViewModel ConnectionDetailsViewModel { get; set; }
    }
}
