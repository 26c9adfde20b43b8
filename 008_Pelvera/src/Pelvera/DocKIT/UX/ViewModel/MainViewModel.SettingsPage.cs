namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        partial void CreateSettingsView()
        {
            _settingsView = new View.Settings { DataContext = this };
        }
    }
}
