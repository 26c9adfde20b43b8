namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The settings page's editors whose view models are kept on the main view model.</summary>
    public partial class MainViewModel
    {
        public FileSettingsViewModel FileSettingsViewModel { get; set; }
        public FilterConditionViewModel FilterCondtionVM { get; set; }
        public ItemsToImportViewModel ItemsToImportViewModel { get; set; }
    }
}
