/*
 * Describes one column-mapping row for a WPF items control, and can also own child rows, since
 * MappingColumns, DefaultColumns, FilePropertyColumns and MetadataColumns each hold more instances
 * of the same type. Most properties store the value and then call OnPropertyChanged with their own
 * name. A few setters cascade: making IsFileProperty or IsMetadataFile equal to Constant_Tabs.Yes
 * sets the other to Constant_Tabs.No, and making IsVisible true clears IsDeleted. DataType and
 * MapColumn are plain auto-properties that raise no notification.
 */
using System.Collections.ObjectModel;
using System.Windows;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// Defines the Column Mapping Model to be data bind on the Windows item control.
	/// Has all the properties and methods defined to Map the source Sharepoint Column to the target Sharepoint Column
    /// </summary>
    public class ColumnMappingModel : SPUIManagement.Wizards.Views.ViewModelBase
    {
        #region Private Members

        /// <summary>
        /// Strings start empty except _selectedItemValue, which starts null, so SelectedItemValue
        /// can be null on a new row.
        /// </summary>
        private string _sharePointColumn = string.Empty;
        private string _source = string.Empty;

        private string _sourceColumn = string.Empty;

        private string _alternateValue = string.Empty;

        private string _defaultValue = string.Empty;

        private string _targetColumn = string.Empty;
        private string _selectedItemValue;

        private string _typeOfValue = string.Empty;

        private string _selectedItem = string.Empty;

        private string _category = string.Empty;
        /// <summary>
        /// Starts Collapsed, so the category stays hidden until CategoryVisible is set.
        /// </summary>
        private Visibility _categoryVisible = Visibility.Collapsed;

        private ObservableCollection<ColumnMappingModel> _mappingColumns = new ObservableCollection<ColumnMappingModel>();
        private ObservableCollection<ColumnMappingModel> _defaultColumns = new ObservableCollection<ColumnMappingModel>();
        private ObservableCollection<ColumnMappingModel> _filePropertyColumns = new ObservableCollection<ColumnMappingModel>();
        private ObservableCollection<ColumnMappingModel> _metadataColumns = new ObservableCollection<ColumnMappingModel>();

        /// <summary>
        /// These defaults agree with the exclusivity rule in the setters below: IsFileProperty
        /// starts at Constant_Tabs.Yes and IsMetadataFile at Constant_Tabs.No. Assigning the fields
        /// directly would bypass that rule.
        /// </summary>
        private string _tabIndexValue = Constant_Tabs.Yes;
        private string _isFileProperty = Constant_Tabs.Yes;
        private string _isMetadataFile = Constant_Tabs.No;

        private bool _isVisible = true;
        private bool _isNewValue;
        /// <summary>
        /// Backs IsDeleted, which notifies under its own property name rather than the field's.
        /// </summary>
        private bool _isDelete;
        /// <summary>
        /// Backs IsExpanderExpanded; the field's spelling differs from the property's.
        /// </summary>
        private bool _isExapanderExpanded;

        private int _rowIndex;

        #endregion

        #region Properties

        public string SharePointColumn
        {
            get { return _sharePointColumn; }
            set
            {
                _sharePointColumn = value;
                OnPropertyChanged("SharePointColumn");
            }
        }

        public string Source
        {
            get { return _source; }
            set
            {
                _source = value;
                OnPropertyChanged("Source");
            }
        }

        public string SourceColumn
        {
            get { return _sourceColumn; }
            set
            {
                _sourceColumn = value;
                OnPropertyChanged("SourceColumn");
            }
        }

        public string AlternateValue
        {
            get { return _alternateValue; }
            set
            {
                _alternateValue = value;
                OnPropertyChanged("AlternateValue");
            }
        }
        public string DefaultValue
        {
            get { return _defaultValue; }
            set
            {
                _defaultValue = value;
                OnPropertyChanged("DefaultValue");
            }
        }
        public string TargetColumn
        {
            get { return _targetColumn; }
            set
            {
                _targetColumn = value;
                OnPropertyChanged("TargetColumn");
            }
        }

        public string SelectedItemValue
        {
            get
            {
                return _selectedItemValue;
            }

            set
            {
                _selectedItemValue = value;
                OnPropertyChanged("SelectedItemValue");
            }
        }

        public string TypeOfValue
        {
            get { return _typeOfValue; }
            set
            {
                _typeOfValue = value;
                OnPropertyChanged("TypeOfValue");
            }
        }

        /// <summary>
        /// SelectedItem and SelectedItemValue are stored separately; setting one does not update
        /// the other.
        /// </summary>
        public string SelectedItem
        {
            get { return _selectedItem; }
            set
            {
                _selectedItem = value;
                OnPropertyChanged("SelectedItem");
            }
        }

        public string Category
        {
            get { return _category; }
            set
            {
                _category = value;
                OnPropertyChanged("Category");
            }
        }

        public Visibility CategoryVisible
        {
            get { return _categoryVisible; }
            set
            {
                _categoryVisible = value;
                OnPropertyChanged("CategoryVisible");
            }
        }

        /// <summary>
        /// Holds the Mapping Columns 
        /// </summary>
        public ObservableCollection<ColumnMappingModel> MappingColumns
        {
            // Returns the live collection, so callers that add or remove rows change this model's
            // list directly, and the collection reports those changes itself.
            get
            {
                return _mappingColumns;
            }
            set
            {
                // Replacing the collection notifies bindings to switch to the new instance; the
                // old one is no longer referenced here.
                _mappingColumns = value;
                OnPropertyChanged("MappingColumns");
            }
        }

        /// <summary>
        /// Holds the Default Column
        /// </summary>
        public ObservableCollection<ColumnMappingModel> DefaultColumns
        {
            get
            {
                return _defaultColumns;
            }
            set
            {
                _defaultColumns = value;
                OnPropertyChanged(@"DefaultColumns");
            }
        }

        /// <summary>
        /// Holds the File Property Columns
        /// </summary>
        public ObservableCollection<ColumnMappingModel> FilePropertyColumns
        {
            get
            {
                return _filePropertyColumns;
            }
            set
            {
                _filePropertyColumns = value;
                OnPropertyChanged("FilePropertyColumns");
            }
        }

        /// <summary>
        /// Holds the List of Metadata Columns 
        /// </summary>
        public ObservableCollection<ColumnMappingModel> MetadataColumns
        {
            get
            {
                return _metadataColumns;
            }
            set
            {
                _metadataColumns = value;
                OnPropertyChanged("MetadataColumns");
            }
        }

        /// <summary>
        /// Stored as given; nothing here renumbers rows when the collections change.
        /// </summary>
        public int RowIndex
        {
            get { return _rowIndex; }
            set
            {
                _rowIndex = value;
                OnPropertyChanged("RowIndex");
            }
        }

        /// <summary>
        /// Holds a Constant_Tabs value as a string, starting at Constant_Tabs.Yes, and has no
        /// cascade.
        /// </summary>
        public string TabIndexValue
        {
            get { return _tabIndexValue; }
            set
            {
                _tabIndexValue = value;
                OnPropertyChanged("TabIndexValue");
            }
        }

        public string IsFileProperty
        {
            get { return _isFileProperty; }
            set
            {
                _isFileProperty = value;
                OnPropertyChanged("IsFileProperty");
                // Runs after the notification and reads back through the getter, so the value must
                // not be null, since Equals is called on it. For example, setting
                // Constant_Tabs.Yes sets IsMetadataFile to Constant_Tabs.No, and that setter's own
                // check stops the cascade there as long as the two constants differ.
                if (IsFileProperty.Equals(Constant_Tabs.Yes))
                    IsMetadataFile = Constant_Tabs.No;
            }
        }

        public string IsMetadataFile
        {
            get { return _isMetadataFile; }
            set
            {
                _isMetadataFile = value;
                OnPropertyChanged("IsMetadataFile");
                // Mirrors the rule above: setting Constant_Tabs.Yes here forces IsFileProperty to
                // Constant_Tabs.No. Setting either property to No leaves the other unchanged, so
                // both can be No at once, while setting either to Yes leaves the other at No.
                if (IsMetadataFile.Equals(Constant_Tabs.Yes))
                    IsFileProperty = Constant_Tabs.No;
            }
        }

        public bool IsVisible
        {
            get { return _isVisible; }
            set
            {
                _isVisible = value;
                OnPropertyChanged("IsVisible");
                OnPropertyChanged("IsVisible");

                // Only the true case acts: making a row visible clears IsDeleted, while hiding it
                // leaves IsDeleted as it was.
                if (IsVisible) IsDeleted = false;
            }
        }

        /// <summary>
        /// Independent of IsVisible and IsDeleted; no other setter here changes it.
        /// </summary>
        public bool IsNewValue
        {
            get { return _isNewValue; }
            set
            {
                _isNewValue = value;
                OnPropertyChanged("IsNewValue");
            }
        }

        public bool IsDeleted
        {
            get { return _isDelete; }
            set
            {
                _isDelete = value;
                OnPropertyChanged("IsDeleted");
            }
        }

        /// <summary>
        /// Stored only for the view's expander; nothing else in this class reads it.
        /// </summary>
        public bool IsExpanderExpanded
        {
            get { return _isExapanderExpanded; }
            set
            {
                _isExapanderExpanded = value;
                OnPropertyChanged("IsExpanderExpanded");
            }
        }

        /// <summary>The SharePoint field kind of the target column, e.g. FieldDateTime.</summary>
        public string DataType { get; set; }

        /// <summary>Whether the row is written into the project's column mapping settings.</summary>
        public bool MapColumn { get; set; }

        #endregion
    }
}
