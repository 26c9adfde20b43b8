using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Input;
using Pelvera.DMS.Controls;
using Pelvera.Windows.Application.Logging;
using SPUIManagement.Wizards.Views;
using ColumnMappingModel = Pelvera.DocKIT.UX.Model.ColumnMappingModel;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// A column mapping template: each target column with the source column, file property or
    /// function that fills it and its default value, kept as the template's mapping settings.
    /// </summary>
    public class ColumnMappingViewModel : MappingTemplateViewModel
    {
        private static readonly string[] FileProperties = { "Created", "Modified", "Created By", "Modified By", "Content Type", "Check In Comments" };

        public ColumnMappingModel _fileColumnMappingRow;

        public string ColumnMappingPath { get; set; } = string.Empty;

        public ObservableCollection<ColumnMappingModel> MappingFileColumns { get; } = new ObservableCollection<ColumnMappingModel>();

        public ColumnMappingModel SelectedColumnMappingItem { get; set; }

        /// <summary>Puts the chosen source (a file property, a metadata column or a function) in the selected row.</summary>
        public ICommand ChangeMetadataRowCommand { get; }

        public ColumnMappingViewModel()
        {
            ChangeMetadataRowCommand = new RelayCommand(value =>
            {
                ColumnMappingModel row = SelectedColumnMappingItem ?? _fileColumnMappingRow;
                if (row == null || value == null) return;
                row.SourceColumn = value.ToString();
                row.Source = value.ToString();
                IsDirty = true;
            });
        }

        /// <summary>The file properties a row can be filled from.</summary>
        public ObservableCollection<ColumnMappingModel> AddDefaultFileProperties()
        {
            return new ObservableCollection<ColumnMappingModel>(FileProperties.Select(name => new ColumnMappingModel { Source = name, SourceColumn = name, TypeOfValue = "File Properties" }));
        }

        /// <summary>The metadata file's columns a row can be filled from; none until a metadata file is chosen.</summary>
        public IEnumerable<ColumnMappingModel> AddMetadataColums()
        {
            return Enumerable.Empty<ColumnMappingModel>();
        }

        /// <summary>Reads the template's rows (unless it is new) and leaves one empty row to add to.</summary>
        public void CheckAvailabiltyMetadataFileColumns(bool loadTemplate, bool addEmptyRow, bool isO365Template)
        {
            MappingFileColumns.Clear();
            if (loadTemplate && !IsNew)
            {
                MappingSettings settings = MappingSettings.CreateInstance(NameOf(ColumnMappingPath), isO365Template);
                foreach (MappingColumns column in settings.ColumnMapping.Columns)
                {
                    MappingFileColumns.Add(new ColumnMappingModel
                    {
                        RowIndex = MappingFileColumns.Count,
                        SharePointColumn = column.Destination,
                        TargetColumn = column.Destination,
                        SourceColumn = column.Source,
                        Source = column.Source,
                        TypeOfValue = column.type,
                        DefaultValue = column.DefaultValue,
                        FilePropertyColumns = AddDefaultFileProperties()
                    });
                }
            }
            if (addEmptyRow)
            {
                _fileColumnMappingRow = new ColumnMappingModel { RowIndex = MappingFileColumns.Count, FilePropertyColumns = AddDefaultFileProperties() };
                MappingFileColumns.Add(_fileColumnMappingRow);
            }
        }

        /// <summary>Writes the rows that name both a source and a target column.</summary>
        public void SaveColumnmapping()
        {
            try
            {
                MappingSettings settings = MappingSettings.CreateInstance(NameOf(ColumnMappingPath), IsO365Template);
                settings.ColumnMapping.Columns.Clear();
                foreach (ColumnMappingModel row in MappingFileColumns.Where(r => !string.IsNullOrWhiteSpace(r.SourceColumn) && !string.IsNullOrWhiteSpace(r.SharePointColumn ?? r.TargetColumn)))
                {
                    settings.ColumnMapping.Columns.Add(new MappingColumns(row.SharePointColumn ?? row.TargetColumn, row.TypeOfValue ?? string.Empty, row.SourceColumn, row.DefaultValue ?? string.Empty));
                }
                settings.Save();
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingViewModel", "SaveColumnmapping", ex.Message);
            }
        }
    }
}
