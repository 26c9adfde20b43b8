using System;
using System.IO;
using System.Linq;
using System.Windows.Input;
using SPUIManagement.Wizards.Views;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// Copies a mapping template under a new name, beside the original in its kind's folder of
    /// the same side; tells why when the new name cannot be used.
    /// </summary>
    public class CopyTemplateViewModel : ViewModelBase
    {
        private string _targetTemplate = string.Empty;
        private string _errorresult = string.Empty;
        private Action _completeCopy;
        private Action _close;

        public TemplateType TemplateType { get; set; }
        public string TemplateName { get; set; } = string.Empty;
        public int MenuIndex { get; set; }
        public bool IsO365Template { get; set; }

        public string TargetTemplate
        {
            get { return _targetTemplate; }
            set { _targetTemplate = value; OnPropertyChanged("TargetTemplate"); }
        }

        public string Errorresult
        {
            get { return _errorresult; }
            set { _errorresult = value; OnPropertyChanged("Errorresult"); }
        }

        public ICommand CopyCommand { get; }
        public ICommand CloseCommand { get; }

        public CopyTemplateViewModel()
        {
            CopyCommand = new RelayCommand(o => Copy());
            CloseCommand = new RelayCommand(o => _close?.Invoke());
        }

        public void SetCompleteCopyAction(Action action) { _completeCopy = action; }

        public void SetCloseAction(Action action) { _close = action; }

        private string[] Folders()
        {
            string config = Pelvera.XPlica.TaskManagerBase.ConfigFolderPath;
            string[] names = TemplateType == TemplateType.FileShare
                ? (IsO365Template
                    ? new[] { SharedConstants.ContentMappingSubFolderName365, SharedConstants.ColumnMappingSubFolderName365, SharedConstants.PermissionMappingSubFolderName365 }
                    : new[] { SharedConstants.ContentMappingSubFolderName, SharedConstants.ColumnMappingSubFolderName, SharedConstants.PermissionMappingSubFolderName })
                : (IsO365Template
                    ? new[] { SharedConstants.XplicaContentMappingSubFolderName365, SharedConstants.XplicaColumnMappingSubFolderName365, SharedConstants.XplicaPermissionMappingSubFolderName365, SharedConstants.SiteListMappingsSubFolderName365 }
                    : new[] { SharedConstants.XplicaContentMappingSubFolderName, SharedConstants.XplicaColumnMappingSubFolderName, SharedConstants.XplicaPermissionMappingSubFolderName, SharedConstants.SiteListMappingsSubFolderName });
            return names.Select(name => config + name).ToArray();
        }

        /// <summary>Copies the template's file to the new name, then runs the completion action.</summary>
        public void Copy()
        {
            string target = (TargetTemplate ?? string.Empty).Trim();
            if (!Pelvera.XPlica.TaskManagerBase.IsValidFileName(target))
            {
                Errorresult = Pelvera.Dockit.Utilities.Constants._ENTERTEMPLATENAME;
                return;
            }
            string folder = Folders().FirstOrDefault(f => File.Exists(Path.Combine(f, TemplateName + SharedConstants.xml)));
            if (folder == null)
            {
                Errorresult = "The template " + TemplateName + " was not found.";
                return;
            }
            string targetFile = Path.Combine(folder, target + SharedConstants.xml);
            if (File.Exists(targetFile))
            {
                Errorresult = "A template named " + target + " already exists.";
                return;
            }
            File.Copy(Path.Combine(folder, TemplateName + SharedConstants.xml), targetFile);
            Errorresult = string.Empty;
            _completeCopy?.Invoke();
        }
    }
}
