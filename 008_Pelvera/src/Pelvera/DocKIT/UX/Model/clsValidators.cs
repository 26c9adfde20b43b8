/*
 * Defines bindable view-model items for validation, plus plain string holders for report rows,
 * export rows and import totals. ValidatorItem and ValidationReportItem derive from ViewModelBase
 * and call OnPropertyChanged after each setter stores its value, so bound views can pick up
 * changes. ReportItems, ReportItemForExport and ImportItemProperties only store strings and raise
 * no change events. ValidationReportItem gathers ReportItems rows in an ObservableCollection,
 * which reports adds and removes but not edits inside a row.
 */
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// One validation step shown in a list: its description, ItemState, selection and success
    /// flags, a progress pair and an optional OneDriveUserDetail.
    /// </summary>
    public class ValidatorItem : ViewModelBase
    {
        private OneDriveUserDetail _userInfo;

        /// <summary>
        /// Both constructors write the backing fields directly, so no change notification fires
        /// while the item is built; isSelected here replaces the field's initial true.
        /// </summary>
        public ValidatorItem(string description, ItemState itemState, bool isSelected, bool isSuccess)
        {
            _isSelected = isSelected;
            _isSuccess = isSuccess;
            _description = description;
            _itemState = itemState;
        }

        /// <summary>
        /// Same as the first constructor but also stores user; passing null leaves UserInfo null,
        /// as the first constructor does.
        /// </summary>
        public ValidatorItem(string description, ItemState itemState, bool isSelected, bool isSuccess,
            OneDriveUserDetail user)
        {
            _isSelected = isSelected;
            _isSuccess = isSuccess;
            _description = description;
            _itemState = itemState;
            _userInfo = user;
        }

        public OneDriveUserDetail UserInfo
        {
            get => _userInfo;
            set
            {
                _userInfo = value;
                OnPropertyChanged(nameof(UserInfo));
            }
        }

        public bool IsSelected
        {
            get => _isSelected;
            // Each setter here raises OnPropertyChanged on every assignment, with no check whether
            // the value actually changed.
            set
            {
                _isSelected = value;
                OnPropertyChanged(nameof(IsSelected));
            }
        }

        public bool IsSuccess
        {
            get => _isSuccess;
            set
            {
                _isSuccess = value;
                OnPropertyChanged(nameof(IsSuccess));
            }
        }

        /// <summary>
        /// UpdateProgressValue and TotalValue are set independently; nothing keeps progress within
        /// 0 to TotalValue or guards a TotalValue of 0, so a caller forming a ratio, such as 25
        /// over 100 giving 0.25, must handle those cases.
        /// </summary>
        public double UpdateProgressValue
        {
            get => _progressValue;
            set
            {
                _progressValue = value;
                OnPropertyChanged(nameof(UpdateProgressValue));
            }
        }

        public double TotalValue
        {
            get => _totalValue;
            set
            {
                _totalValue = value;
                OnPropertyChanged(nameof(TotalValue));
            }
        }

        public ItemState ItemState
        {
            get => _itemState;
            set
            {
                _itemState = value;
                OnPropertyChanged(nameof(ItemState));
            }
        }

        public string Description
        {
            get => _description;
            set
            {
                _description = value;
                OnPropertyChanged(nameof(Description));
            }
        }

        private bool _isSelected = true;
        private bool _isSuccess;
        private double _progressValue;
        private double _totalValue;
        private ItemState _itemState;
        private string _description;
    }

    /// <summary>
    /// A titled group of report rows; Title and Description notify bound views when set.
    /// </summary>
    public class ValidationReportItem : ViewModelBase
    {
        private string _title;
        private string _description;

        public string Title
        {
            get => _title;
            set
            {
                _title = value;
                OnPropertyChanged(nameof(Title));
            }
        }

        public string Description
        {
            get => _description;
            set
            {
                _description = value;
                OnPropertyChanged(nameof(Description));
            }
        }

        /// <summary>
        /// Auto-property: replacing the collection raises no notification, and it stays null until
        /// assigned, so set it before adding rows.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<ReportItems> ValidationItems { get; set; }
    }
    /// <summary>
    /// One report row; every field is a string, including IsFixed, ActivityDate and the index
    /// values, and nothing raises change events, so edits after binding are not announced.
    /// </summary>
    public class ReportItems
    {
        private string _isFixed;
        private string _activityDate;
        private string _sourceIndex;
        private string _source;
        private string _destination;
        private string _errorIndex;
        private string _remarks;
        private string _reportingPath;
        public string IsFixed
        {
            get { return _isFixed; }
            set { _isFixed = value; }
        }
        public string ActivityDate
        {
            get { return _activityDate; }
            set { _activityDate = value; }
        }
        public string SourceIndex
        {
            get { return _sourceIndex; }
            set { _sourceIndex = value; }
        }
        public string Source
        {
            get { return _source; }
            set { _source = value; }
        }
        public string Destination
        {
            get { return _destination; }
            set { _destination = value; }
        }
        public string Errorindex
        {
            get { return _errorIndex; }
            set { _errorIndex = value; }
        }
        public string Remarks
        {
            get { return _remarks; }
            set { _remarks = value; }
        }
        public string ReportingPath
        {
            get { return _reportingPath; }
            set { _reportingPath = value; }
        }
    }
    /// <summary>
    /// Holds only Source, Destination and Remarks, a subset of the ReportItems columns; filling it
    /// from a row is left to the caller.
    /// </summary>
    public class ReportItemForExport
    {
        private string _source;
        private string _destination;
        private string _remarks;
        public string Source
        {
            get { return _source; }
            set { _source = value; }
        }
        public string Destination
        {
            get { return _destination; }
            set { _destination = value; }
        }
        public string Remarks
        {
            get { return _remarks; }
            set { _remarks = value; }
        }
    }
    /// <summary>
    /// Import totals kept as strings, so counts and sizes must be formatted before storing and
    /// parsed before any arithmetic.
    /// </summary>
    public class ImportItemProperties
    {
        private string _files;
        private string _folders;
        private string _size;
        public string Files
        {
            get { return _files; }
            set { _files = value; }
        }
        public string Folders
        {
            get { return _folders; }
            set { _folders = value; }
        }
        public string Size
        {
            get { return _size; }
            set { _size = value; }
        }
    }
}
