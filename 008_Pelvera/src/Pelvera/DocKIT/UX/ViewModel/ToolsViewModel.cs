using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The tools view's time zone panel: the saved mappings of site time zones to system time
    /// zones, shown only when there are some.
    /// </summary>
    public class ToolsViewModel : ViewModelBase
    {
        private Visibility _timeZoneVisibility = Visibility.Collapsed;

        public ObservableCollection<TimeZoneMapping> TimeZoneMappings { get; } = new ObservableCollection<TimeZoneMapping>();

        public Visibility TimeZoneVisibility { get => _timeZoneVisibility; set { _timeZoneVisibility = value; OnPropertyChanged(); } }

        public async Task LoadTimeZoneDetails()
        {
            TimeZoneMappings.Clear();
            if (TimeZoneMappingSettings.DoesTimeZoneMappingFileExist())
            {
                TimeZoneMappingSettings settings = await TimeZoneMappingSettings.LoadAsync();
                foreach (TimeZoneMapping mapping in settings.TimeZoneMappings)
                    TimeZoneMappings.Add(mapping);
            }
            TimeZoneVisibility = TimeZoneMappings.Count > 0 ? Visibility.Visible : Visibility.Collapsed;
        }
    }
}
