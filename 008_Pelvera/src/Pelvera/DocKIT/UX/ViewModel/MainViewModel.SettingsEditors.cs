namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The settings page's items-to-import editor, whose view model is kept on the main view model.</summary>
    public partial class MainViewModel
    {
        public ItemsToImportViewModel ItemsToImportViewModel { get; set; }
    }
}
