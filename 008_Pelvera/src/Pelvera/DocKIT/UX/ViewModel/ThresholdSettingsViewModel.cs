using System.Windows.Controls;
using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The project configuration screen's upload limits, kept in the project's threshold settings:
    /// the share of bandwidth the upload may use and the number of files uploaded at once.
    /// </summary>
    public class ThresholdSettingsViewModel : ViewModelBase
    {
        private readonly ProjectSettings _settings;

        public ThresholdSettingsViewModel(ProjectSettings settings)
        {
            _settings = settings;
        }

        /// <summary>The action button that the filter screen enables again once a choice is made.</summary>
        public Button allowToSelectActionBtn
        {
            get { return _allowToSelectActionBtn ?? (_allowToSelectActionBtn = new Button()); }
            set { _allowToSelectActionBtn = value; }
        }
        private Button _allowToSelectActionBtn;

        public double uploadFilesPercentageUse
        {
            get { return _settings.Threshold.MaxBandwidthUsageInPercentage; }
            set { _settings.Threshold.MaxBandwidthUsageInPercentage = (int)value; OnPropertyChanged(); }
        }

        public double ConcurrentFilesUploadCount
        {
            get { return _settings.Threshold.MaxConcurrentFileUploadCount; }
            set { _settings.Threshold.MaxConcurrentFileUploadCount = (int)value; OnPropertyChanged(); }
        }
    }
}
