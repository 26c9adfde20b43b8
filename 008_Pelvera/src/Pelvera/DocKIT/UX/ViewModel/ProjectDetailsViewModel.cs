using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>A project's settings as the read-only project details view shows them.</summary>
    public class ProjectDetailsViewModel : ViewModelBase
    {
        public ProjectSettings _projectSettings;

        /// <summary>The folder the project's settings were read from.</summary>
        public string _projectFolderPath;

        private ThresholdSettingsViewModel _thresholdSettings;

        /// <summary>The project's upload limits.</summary>
        public ThresholdSettingsViewModel ThresholdSettings
        {
            get { return _thresholdSettings; }
            set { _thresholdSettings = value; OnPropertyChanged(); }
        }

        /// <summary>Shows the upload limits of the project's settings.</summary>
        public void BindThresholdSettings()
        {
            ThresholdSettings = new ThresholdSettingsViewModel(_projectSettings);
        }
    }
}
