using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using Pelvera.DMS;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;
using TaskSettings = Pelvera.Dockit.Importing.Model.TaskSettings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The renaming rules screen: the longest file and folder names the job keeps, held in a
    /// project's file and folder settings; for a file-share task also the characters found in
    /// names and what replaces them, kept as the task's character mapping profile.
    /// </summary>
    public class RenamingRulesViewModel : ViewModelBase
    {
        private readonly ProjectSettings _settings;
        private readonly bool _isO365Template;
        private int _maxAllowedFileNameLength;
        private int _maxAllowedFolderNameLength;

        public ObservableCollection<RenamingRulesModel> RenamingRules { get; } = new ObservableCollection<RenamingRulesModel>();

        public RenamingRulesViewModel(ProjectSettings settings)
        {
            _settings = settings;
        }

        public int MaxAllowedFileNameLength
        {
            get { return _settings != null ? _settings.FileSettings.MaxAllowedFileNameLength : _maxAllowedFileNameLength; }
            set
            {
                if (_settings != null) _settings.FileSettings.MaxAllowedFileNameLength = value;
                else _maxAllowedFileNameLength = value;
                OnPropertyChanged();
            }
        }

        public int MaxAllowedFolderNameLength
        {
            get { return _settings != null ? _settings.FolderOptions.MaxAllowedFolderNameLength : _maxAllowedFolderNameLength; }
            set
            {
                if (_settings != null) _settings.FolderOptions.MaxAllowedFolderNameLength = value;
                else _maxAllowedFolderNameLength = value;
                OnPropertyChanged();
            }
        }

        /// <summary>Reads the rules of the task's character mapping profile and its name limits.</summary>
        public RenamingRulesViewModel(TaskSettings taskSettings, bool isO365Template)
        {
            _isO365Template = isO365Template;
            MaxAllowedFileNameLength = taskSettings.FileOptions.MaxAllowedFileNameLength > 0 ? taskSettings.FileOptions.MaxAllowedFileNameLength : SPItemNameValidator.MaxFileNameLength;
            MaxAllowedFolderNameLength = taskSettings.FolderOptions.MaxAllowedFolderNameLength > 0 ? taskSettings.FolderOptions.MaxAllowedFolderNameLength : SPItemNameValidator.MaxFolderNameLength;
            string profile = ProfileName(taskSettings);
            CharacterMapping mapping = new CharacterMapping(isO365Template);
            if (!string.IsNullOrEmpty(profile) && mapping.Exists(profile))
            {
                foreach (DataRow row in mapping.Mappings(profile))
                {
                    RenamingRules.Add(new RenamingRulesModel { Find = row["Chars"].ToString(), Replace = row["Replace"].ToString(), IsInitialValue = true });
                }
            }
            RenamingRules.Add(new RenamingRulesModel { IsNewValue = true });
        }

        private static string ProfileName(TaskSettings taskSettings)
        {
            return string.IsNullOrEmpty(taskSettings.FileOptions.CharacterMapping) ? taskSettings.TaskName : taskSettings.FileOptions.CharacterMapping;
        }

        /// <summary>
        /// Saves the rules that name characters to find as the task's character mapping profile
        /// and points the task's file and folder options at it, with the name limits.
        /// </summary>
        public void SaveRenamingRulesTemplate(TaskSettings taskSettings)
        {
            taskSettings.FileOptions.MaxAllowedFileNameLength = MaxAllowedFileNameLength;
            taskSettings.FolderOptions.MaxAllowedFolderNameLength = MaxAllowedFolderNameLength;
            string profile = ProfileName(taskSettings);
            if (string.IsNullOrEmpty(profile))
                return;
            CharacterMapping mapping = new CharacterMapping(_isO365Template);
            if (mapping.Exists(profile))
                mapping.Clear(profile);
            else
                mapping.Add(profile);
            foreach (RenamingRulesModel rule in RenamingRules.Where(r => !r.IsDelete && !string.IsNullOrEmpty(r.Find)))
            {
                mapping.Add(profile, rule.Find, rule.Replace ?? string.Empty);
            }
            mapping.Save(_isO365Template);
            taskSettings.FileOptions.CharacterMapping = profile;
            taskSettings.FolderOptions.CharacterMapping = profile;
        }
    }
}
