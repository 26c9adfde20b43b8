/*
 * Holds one filter condition row for binding. It carries column names, the chosen operator and
 * connector, several value fields including a date, and Yes/No flags for whether the row uses a
 * file property or metadata. Every setter stores the value and raises a change notification, even
 * when the value has not changed. The row also carries its own option lists, whose entries are
 * further instances of this type. A few setters change sibling flags so that the two property-kind
 * flags, and the visible and deleted pair, stay consistent.
 */
using System;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows;
using SPUIManagement.Wizards.Views;
using PropertyValue = Pelvera.DocKIT.UX.Model.Constant_Tabs;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// The Yes and No strings used by the flag properties come from Constant_Tabs through the
    /// PropertyValue alias. Comparisons against them use string Equals, so they are ordinal and
    /// case-sensitive.
    /// </summary>
    public class FilterConditionModel : ViewModelBase
    {
        string _sharepointcolumn = string.Empty;
        public string SharePointColumn
        {
            get
            {
                return _sharepointcolumn;
            }
            set
            {
                _sharepointcolumn = value;
                OnPropertyChanged(nameof(SharePointColumn));
            }
        }
        string _source = string.Empty;
        public string Source
        {
            get
            {
                return _source;
            }
            set
            {
                _source = value;
                OnPropertyChanged(nameof(Source));
            }
        }
        string _sourceColumn = string.Empty;
        public string SourceColumn
        {
            get
            {
                return _sourceColumn;
            }
            set
            {
                _sourceColumn = value;
                OnPropertyChanged(nameof(SourceColumn));
            }
        }

        string _alternateValue = string.Empty;
        public string AlternateValue
        {
            get
            {
                return _alternateValue;
            }
            set
            {
                _alternateValue = value;
                OnPropertyChanged(nameof(AlternateValue));
            }
        }

        string _DefaultValue = string.Empty;
        public string DefaultValue
        {
            get
            {
                return _DefaultValue;
            }
            set
            {
                _DefaultValue = value;
                OnPropertyChanged(nameof(DefaultValue));
            }
        }
        string _targetColumn = string.Empty;
        public string TargetColumn
        {
            get
            {
                return _targetColumn;
            }
            set
            {
                _targetColumn = value;
                OnPropertyChanged(nameof(TargetColumn));
            }
        }
     
        /// <summary>
        /// Unlike the neighbouring string fields, which start empty, this one starts as null, so
        /// readers of SelectedItemValue must allow for null until it is set.
        /// </summary>
        string _selectedItemValue;

        public string SelectedItemValue
        {
            get { return _selectedItemValue; }
            set {
                _selectedItemValue = value;
                OnPropertyChanged(nameof(SelectedItemValue));
            }
        }

        string _typeOfValue = string.Empty;
        public string TypeOfValue
        {
            get
            {
                return _typeOfValue;
            }
            set
            {
                _typeOfValue = value;
                OnPropertyChanged(nameof(TypeOfValue));
            }
        }
        string _SelectedItem = string.Empty;
        public string SelectedItem
        {
            get
            {
                return _SelectedItem;
            }
            set
            {
                _SelectedItem = value;
                OnPropertyChanged(nameof(SelectedItem));
            }
        }

        string _Category = string.Empty;
        public string Category
        {
            get
            {
                return _Category;
            }
            set
            {
                _Category = value;
                OnPropertyChanged(nameof(Category));
            }
        }
        /// <summary>
        /// Starts collapsed, and nothing in this class changes it, so the category part stays
        /// hidden until a caller sets it to Visible.
        /// </summary>
        Visibility _CategoryVisible = Visibility.Collapsed;
        public Visibility CategoryVisible
        {
            get
            {
                return _CategoryVisible;
            }
            set
            {
                _CategoryVisible = value;
                OnPropertyChanged(nameof(CategoryVisible));
            }
        }

        /// <summary>
        /// Option list for mapping columns. Each row gets its own empty collection at construction,
        /// and its entries are themselves FilterConditionModel objects.
        /// </summary>
        ObservableCollection<FilterConditionModel> _MappingColumns = new ObservableCollection<FilterConditionModel>();
        public ObservableCollection<FilterConditionModel> MappingColumns
        {
            get
            {
                return _MappingColumns;
            }
            set
            {
                _MappingColumns = value;
                OnPropertyChanged(nameof(MappingColumns));
            }
        }

        ObservableCollection<FilterConditionModel> _DefaultColumns = new ObservableCollection<FilterConditionModel>();
        public ObservableCollection<FilterConditionModel> DefaultColumns
        {
            get
            {
                return _DefaultColumns;
            }
            set
            {
                _DefaultColumns = value;
                OnPropertyChanged(nameof(DefaultColumns));
            }
        }

        ObservableCollection<FilterConditionModel> _filePropertyColumns = new ObservableCollection<FilterConditionModel>();
        public ObservableCollection<FilterConditionModel> FilePropertyColumns
        {
            get
            {
                return _filePropertyColumns;
            }
            set
            {
                _filePropertyColumns = value;
                OnPropertyChanged(nameof(FilePropertyColumns));
            }
        }

        ObservableCollection<FilterConditionModel> _MetadataColumns = new ObservableCollection<FilterConditionModel>();
        public ObservableCollection<FilterConditionModel> MetadataColumns
        {
            get
            {
                return _MetadataColumns;
            }
            set
            {
                _MetadataColumns = value;
                OnPropertyChanged(nameof(MetadataColumns));
            }
        }
        /// <summary>
        /// Operator choices are FilterConditionModel objects too. OperatorSelectedItem points at
        /// one of them while OperatorValue holds a plain string, and this class does not keep the
        /// two in step.
        /// </summary>
        ObservableCollection<FilterConditionModel> _operatorValues = new ObservableCollection<FilterConditionModel>();
        public ObservableCollection<FilterConditionModel> OperatorValues
        {
            get
            {
                return _operatorValues;
            }
            set
            {
                _operatorValues = value;
                OnPropertyChanged(nameof(OperatorValues));
            }
        }
        int _rowIndex;
        public int RowIndex
        {
            get
            {
                return _rowIndex;
            }
            set
            {
                _rowIndex = value;
                OnPropertyChanged(nameof(RowIndex));
            }
        }
        /// <summary>
        /// Holds a Yes/No string that starts at Yes; it is a string constant, not an integer index.
        /// </summary>
        string _tabIndexValue = PropertyValue.Yes;
        public string TabIndexValue
        {
            get { return _tabIndexValue; }
            set
            {
                _tabIndexValue = value;
                OnPropertyChanged(nameof(TabIndexValue));
            }
        }
       
        /// <summary>
        /// Starts at Yes while IsMetadataFile starts at No, so a new row begins with the
        /// file-property flag set and the metadata flag cleared.
        /// </summary>
        string _IsFileProperty = PropertyValue.Yes;
        public string IsFileProperty {
            get
            {
                return _IsFileProperty;
            }
            set
            {
                _IsFileProperty = value;
                OnPropertyChanged(nameof(IsFileProperty));
                // Setting Yes here forces IsMetadataFile to No; that setter sees No and stops, so
                // the pair cannot recurse. Setting No leaves the other flag alone, so both can end
                // up No. The value must not be null, because Equals is called on it.
                if (IsFileProperty.Equals(PropertyValue.Yes))
                {
                    IsMetadataFile = PropertyValue.No;
                }
            }
        }
        
        string _ISMetadataFile= PropertyValue.No;
        public string IsMetadataFile
        {
            get
            {
                return _ISMetadataFile;
            }
            set
            {
                _ISMetadataFile = value;
                OnPropertyChanged(nameof(IsMetadataFile));
                // Mirror of the rule in IsFileProperty. For example, setting this to Yes raises
                // its own notification, then sets IsFileProperty to No, which raises a second
                // notification and changes nothing further.
                if (IsMetadataFile.Equals(PropertyValue.Yes))
                {
                    IsFileProperty = PropertyValue.No;
                }
            }
        }

        bool _Isvisible = true;
        public bool IsVisible { 
            get
            {
                return _Isvisible;
            }
            set
            {
                _Isvisible = value;
                OnPropertyChanged(nameof(IsVisible));
                OnPropertyChanged(nameof(IsVisible));
                // Making a row visible also clears IsDeleted. Hiding it leaves IsDeleted as it
                // was, so a hidden row is not necessarily marked deleted.
                if (IsVisible)
                {
                    IsDeleted = false;
                }
            }
        }
        bool _IsNewvalue;
        public bool IsNewValue
        {
            get { return _IsNewvalue; }
            set {
                _IsNewvalue = value;
                OnPropertyChanged(nameof(IsNewValue));
            }
        }

        bool _Isdeleted;
        public bool IsDeleted
        {
            get { return _Isdeleted; }
            set {
                _Isdeleted = value;
                OnPropertyChanged(nameof(IsDeleted));
            }
        }

        bool _isExpanderExpanded;
        public bool IsExpanderExpanded
        {
            get { return _isExpanderExpanded; }
            set
            {
                _isExpanderExpanded = value;
                OnPropertyChanged(nameof(IsExpanderExpanded));
            }
        }

        string _operatorvalue = string.Empty;
        public string OperatorValue
        {
            get
            {
                return _operatorvalue;
            }
            set
            {
                _operatorvalue = value;
                OnPropertyChanged(nameof(OperatorValue));
            }
        }

        string _connectorValue = string.Empty;
        public string ConnectorValue
        {
            get
            {
                return _connectorValue;
            }
            set
            {
                _connectorValue = value;
                OnPropertyChanged(nameof(ConnectorValue));
            }
        }

        FilterConditionModel _operatorselecteditem;
        public FilterConditionModel OperatorSelectedItem
        {
            get
            {
                return _operatorselecteditem;
            }
            set
            {
                _operatorselecteditem = value;
                OnPropertyChanged(nameof(OperatorSelectedItem));
            }
        }
        /// <summary>
        /// Kept separately from ConnectorValue; this class never derives one from the other.
        /// </summary>
        int _connectorIndex;
        public int ConnectorIndex
        {
            get
            {
                return _connectorIndex;
            }
            set
            {
                _connectorIndex = value;
                OnPropertyChanged(nameof(ConnectorIndex));
            }
        }



        /// <summary>
        /// Collapsed by default and changed only from outside this class.
        /// </summary>
        Visibility _DateVisibility = Visibility.Collapsed;
        public Visibility DateVisibility
        {
            get
            {
                return _DateVisibility;
            }
            set
            {
                _DateVisibility = value;
                OnPropertyChanged(nameof(DateVisibility));
            }
        }
        /// <summary>
        /// Initialized from the local clock when the row is constructed, so a new row shows its
        /// creation moment rather than DateTime's minimum value.
        /// </summary>
        DateTime _datevalue = DateTime.Now;
        public DateTime DateValue
        {
            get
            {
                return _datevalue;
            }
            set
            {
                _datevalue = value;
                OnPropertyChanged(nameof(DateValue));
            }
        }

    }
}
