using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The renaming rules screen of a project: the longest file and folder names the job keeps,
    /// held in the project's file and folder settings.
    /// </summary>
    public class RenamingRulesViewModel : ViewModelBase
    {
        private readonly ProjectSettings _settings;

        public RenamingRulesViewModel(ProjectSettings settings)
        {
            _settings = settings;
        }

        public int MaxAllowedFileNameLength
        {
            get => _settings.FileSettings.MaxAllowedFileNameLength;
            set { _settings.FileSettings.MaxAllowedFileNameLength = value; OnPropertyChanged(); }
        }

        public int MaxAllowedFolderNameLength
        {
            get => _settings.FolderOptions.MaxAllowedFolderNameLength;
            set { _settings.FolderOptions.MaxAllowedFolderNameLength = value; OnPropertyChanged(); }
        }
    }
}
