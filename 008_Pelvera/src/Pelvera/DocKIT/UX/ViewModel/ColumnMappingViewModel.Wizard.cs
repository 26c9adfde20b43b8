using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DMS.Controls;
using MappingSettings = Pelvera.XPlica.MappingSettings;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The column mapping as the SharePoint job wizard's column mapping page drives it.</summary>
    public partial class ColumnMappingViewModel
    {
        /// <summary>The file-share job the mapping belongs to, when the wizard has one.</summary>
        public Pelvera.Dockit.Importing.Model.TaskSettings _taskSettings;
        public bool _doesPropertyLoadNeeded = true;
        public Visibility _FilePropertyVisibility = Visibility.Visible;

        private Visibility _o365Visibility = Visibility.Visible, _errorMsgVisibility = Visibility.Collapsed;

        public ColumnMappingViewModel(ProjectSettings settings, Pelvera.Dockit.Importing.Model.TaskSettings taskSettings) : this(settings)
        {
            _taskSettings = taskSettings;
        }

        /// <summary>Set by the SharePoint job wizard: its templates are the SharePoint column mapping templates.</summary>
        public bool IsSPColumnMapping { get; set; }

        public Visibility O365Visibility { get => _o365Visibility; set { _o365Visibility = value; OnPropertyChanged(); } }
        public Visibility ErrorMsgVisibility { get => _errorMsgVisibility; set { _errorMsgVisibility = value; OnPropertyChanged(); } }

        /// <summary>The wizard's form: the rows come from the saved mapping file or the default columns as in the two-flag form.</summary>
        public void CheckAvailabiltyMetadataFileColumns(bool isFromFile, bool isFromNavigation, bool isListColumns, bool isLibraryColumns, bool isO365, bool isSPColumnMapping)
        {
            IsSPColumnMapping = isSPColumnMapping;
            CheckAvailabiltyMetadataFileColumns(isFromFile, isFromNavigation);
        }

        /// <summary>The wizard's form of reading a named column mapping template.</summary>
        public Task LoadColumnMappingFilesValuesAsync(string templatename, bool isSPTemplate, bool isO365Template)
        {
            return LoadColumnMappingFilesValuesAsync(templatename);
        }

        /// <summary>Writes the rows that name both columns as the column mapping template the wizard reads back by name.</summary>
        public void SaveAsSPColumnMappingTemlate(string templateName)
        {
            MappingSettings template = MappingSettings.CreateInstance(templateName, false);
            template.TemplateName = templateName;
            template.ColumnMapping.Columns = MappingFileColumns
                .Where(c => !string.IsNullOrWhiteSpace(c.SourceColumn) && !string.IsNullOrWhiteSpace(c.TargetColumn))
                .Select(c => new MappingColumns(c.TargetColumn.Trim(), string.Empty, c.SourceColumn.Trim(), c.DefaultValue ?? string.Empty)).ToList();
            template.Save();
        }
    }
}
