/*
 * Models a permission mapping as three bindable classes. PermissionMappingModel is one mapping
 * row: its SourceChildrenItems list holds SourcePermission entries and its TargetItems list holds
 * TargetPermission entries. Each property setter stores the value and then calls OnPropertyChanged
 * with the property's name, so bound views see every assignment, even one that repeats the current
 * value. String properties start empty rather than null.
 */
using System.Collections.ObjectModel;
using SPUIManagement.Wizards.Views;

namespace DockitControls.Model
{
    public class PermissionMappingModel : ViewModelBase
    {
        /// <summary>
        /// Creates both lists up front, so code and bindings can add entries to a new row without
        /// first assigning a collection.
        /// </summary>
        public PermissionMappingModel()
        {
            _targetItems = new ObservableCollection<TargetPermission>();
            _sourceChildrenItems = new ObservableCollection<SourcePermission>();
        }
        private string _sourcePermissionName = string.Empty;
        public string SourcePermissionName
        {
            get { return _sourcePermissionName; }
            set
            {
                _sourcePermissionName = value;
                OnPropertyChanged("SourcePermissionName");
            }
        }

        private string _targetPermissionName = string.Empty;
        public string TargetPermissionName
        {
            get { return _targetPermissionName; }
            set
            {
                _targetPermissionName = value;
                OnPropertyChanged("TargetPermissionName");
            }
        }

        private bool _canEdit;
        public bool CanEdit
        {
            get { return _canEdit; }
            set
            {
                _canEdit = value;
                OnPropertyChanged("CanEdit");
            }
        }

        /// <summary>
        /// IsLastItem and CanEdit are plain flags set from outside; nothing in this class derives
        /// them from the lists.
        /// </summary>
        private bool _isLastItem;
        public bool IsLastItem
        {
            get { return _isLastItem; }
            set
            {
                _isLastItem = value;
                OnPropertyChanged("IsLastItem");
            }
        }

        /// <summary>
        /// The row and each SourcePermission both have a SourceGroup, but the two are separate
        /// fields that nothing here keeps in step.
        /// </summary>
        private string _sourceGroup = string.Empty;
        public string SourceGroup
        {
            get { return _sourceGroup; }
            set
            {
                _sourceGroup = value;
                OnPropertyChanged("SourceGroup");
            }
        }

        /// <summary>
        /// Replacing the collection raises SourceChildrenItems. Changes inside the existing
        /// collection are reported by the collection itself, not by this setter.
        /// </summary>
        private ObservableCollection<SourcePermission> _sourceChildrenItems;
        public ObservableCollection<SourcePermission> SourceChildrenItems
        {
            get { return _sourceChildrenItems; }
            set
            {
                _sourceChildrenItems = value;
                OnPropertyChanged("SourceChildrenItems");
            }
        }

        private ObservableCollection<TargetPermission> _targetItems;
        public ObservableCollection<TargetPermission> TargetItems
        {
            get { return _targetItems; }
            set
            {
                _targetItems = value;
                OnPropertyChanged("TargetItems");
            }
        }
    }

    public class SourcePermission : ViewModelBase
    {
        private string _source = string.Empty;
        public string Source
        {
            get { return _source; }
            set
            {
                _source = value;
                OnPropertyChanged("Source");
            }
        }

        /// <summary>
        /// A new source entry is categorised as Other until a category is assigned.
        /// </summary>
        private SourcePermissionCategory _sourcePermissionCategory = SourcePermissionCategory.Other;
        public SourcePermissionCategory SourcePermissionCategory
        {
            get { return _sourcePermissionCategory; }
            set
            {
                _sourcePermissionCategory = value;
                OnPropertyChanged("SourcePermissionCategory");
            }
        }

        private string _sourceGroup = string.Empty;
        public string SourceGroup
        {
            get { return _sourceGroup; }
            set
            {
                _sourceGroup = value;
                OnPropertyChanged("SourceGroup");
            }
        }
    }

    /// <summary>
    /// Holds a single target name plus its check state.
    /// </summary>
    public class TargetPermission : ViewModelBase
    {        
        private string _target = string.Empty;
        public string Target
        {
            get { return _target; }
            set
            {
                _target = value;
                OnPropertyChanged("Target");
            }
        }

        /// <summary>
        /// Starts false, so no target is ticked on a new entry.
        /// </summary>
        private bool _isPermissionChecked;
        public bool IsPermissionChecked
        {
            get { return _isPermissionChecked; }
            set
            {
                _isPermissionChecked = value;
                OnPropertyChanged("IsPermissionChecked");
            }
        }
    }
}
