namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The file settings of the job being edited, kept between visits of the settings page.</summary>
        public FileSettingsViewModel FileSettingsViewModel { get; set; }
    }
}
