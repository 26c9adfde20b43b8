/*
 * Models a permission mapping row. It holds a source permission or group with its child source
 * entries, the target permissions that can be ticked, and flags for editing and connection
 * availability. The two child collections are created in the constructor and registered with WPF
 * collection synchronization, each with its own lock object. This lets them be changed off the UI
 * thread while bound, provided the writer holds the matching lock. SourcePermission and
 * TargetPermission are the item types held in those collections.
 */
using System.Collections.ObjectModel;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Data;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class PermissionMappingModel : ViewModelBase
    {
        string _sourcePermissionName=string.Empty;
        public string SourcePermissionName
        {
            get
            {
                return _sourcePermissionName;
            }
            set
            {
                _sourcePermissionName = value;
                OnPropertyChanged(nameof(SourcePermissionName));
            }
        }
        string _targetPermissionName = string.Empty;
        public string TargetPermissionName
        {
            get
            {
                return _targetPermissionName;
            }
            set
            {
                _targetPermissionName = value;
                OnPropertyChanged(nameof(TargetPermissionName));
            }
        }
        bool _canEdit;
        public bool CanEdit
        {
            get
            {
                return _canEdit;
            }
            set
            {
                _canEdit = value;
                // The notification name here is a literal and must match the property name
                // exactly, or bindings miss the change.
                OnPropertyChanged("CanEdit");
            }
        }
        bool _islastitem;
        public bool IsLastItem
        {
            get
            {
                return _islastitem;
            }
            set
            {
                _islastitem = value;
                OnPropertyChanged("IsLastItem");
            }
        }
        /// <summary>
        /// Field initializers run before this body, so _lock and _SourceChildreLock already exist
        /// here even though they are declared further down.
        /// </summary>
        public PermissionMappingModel()
        {
            _targetItems = new ObservableCollection<TargetPermission>();
            BindingOperations.EnableCollectionSynchronization(_targetItems, _lock);
            _sourceChildrenItems = new ObservableCollection<SourcePermission>();
            BindingOperations.EnableCollectionSynchronization(_sourceChildrenItems, _SourceChildreLock);

        }

        /// <summary>
        /// Each lock object is paired with one collection: _lock with _targetItems and
        /// _SourceChildreLock with _sourceChildrenItems.
        /// </summary>
        object _lock = new object();
        object _SourceChildreLock = new object();

        string _sourceGroup = string.Empty;
        public string SourceGroup
        {
            get
            {
                return _sourceGroup;
            }
            set
            {
                _sourceGroup = value;
                OnPropertyChanged(nameof(SourceGroup));
            }
        }

        ObservableCollection<SourcePermission> _sourceChildrenItems;
        public ObservableCollection<SourcePermission> SourceChildrenItems
        {
            get
            {
                return _sourceChildrenItems;
            }
            // Assigning a new collection here replaces the one registered in the constructor, and
            // this class does not register the new instance for synchronization.
            set
            {
                _sourceChildrenItems = value;
                OnPropertyChanged(nameof(SourceChildrenItems));
            }
        }

        ObservableCollection<TargetPermission> _targetItems;
        public ObservableCollection<TargetPermission> TargetItems
        {
            get
            {
                return _targetItems;
            }
            set
            {
                _targetItems = value;
                OnPropertyChanged("TargetItems");
            }

        }

        bool _issourceConnectionAvailable;
        public bool IsSourceConnectionAvailable
        {
            get
            {
                return _issourceConnectionAvailable;
            }
            set
            {
                _issourceConnectionAvailable = value;
                OnPropertyChanged(nameof(IsSourceConnectionAvailable));
            }
        }
        bool _isTargetConnectionAvailable;
        public bool IsTargetConnectionAvailable
        {
            get
            {
                return _isTargetConnectionAvailable;
            }
            set
            {
                _isTargetConnectionAvailable = value;
                OnPropertyChanged(nameof(IsTargetConnectionAvailable));
            }
        }
    }

    /// <summary>
    /// One source-side entry held in a mapping row's SourceChildrenItems; it carries its own group
    /// name, separate from the row's.
    /// </summary>
    public class SourcePermission : ViewModelBase
    {
        string _source = string.Empty;
        public string Source
        {
            get { return _source; }
            set
            {
                _source = value;
                OnPropertyChanged(nameof(Source));
            }
        }

        /// <summary>
        /// Defaults to Other, so an entry whose category is never set reports Other.
        /// </summary>
        SourcePermissionCategory _sourcePermissionCategory = SourcePermissionCategory.Other;
        public SourcePermissionCategory SourcePermissionCategory
        {
            get
            {
                return _sourcePermissionCategory;
            }
            set
            {
                _sourcePermissionCategory = value;
                OnPropertyChanged(nameof(SourcePermissionCategory));
            }
        }

        string _sourceGroup = string.Empty;
        public string SourceGroup
        {
            get
            {
                return _sourceGroup;
            }
            set
            {
                _sourceGroup = value;
                OnPropertyChanged(nameof(SourceGroup));
            }
        }
    }

    /// <summary>
    /// One tickable target permission entry held in a mapping row's TargetItems.
    /// </summary>
    public class TargetPermission : ViewModelBase
    {
        string _target = string.Empty;
        public string Target
        {
            get
            {
                return _target;
            }
            set
            {
                _target = value;
                OnPropertyChanged(nameof(Target));
            }
        }
        bool _ispermissionchecked;
        public bool IsPermissionChecked
        {
            get
            {
                return _ispermissionchecked;
            }
            set
            {
                _ispermissionchecked = value;
                OnPropertyChanged("IsPermissionChecked");
            }
        }
    }
}
