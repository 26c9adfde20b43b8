namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The connection details shown after the connection panel.</summary>
        public ConnectionDetailViewModel ConnectionDetailsViewModel { get; set; }
    }
}
