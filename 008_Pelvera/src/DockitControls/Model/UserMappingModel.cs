/*
 * Holds one row of a source-to-target user mapping, pairing each source attribute (ID, name, login
 * name, email, group) with its target counterpart, plus row state flags and a combo box
 * visibility. Every setter stores its value and then calls OnPropertyChanged with the property's
 * name, without comparing to the old value. Strings start empty and ComboVisibility starts
 * collapsed, so a new row shows no combo box until something sets it.
 */
using System.Windows;
using SPUIManagement.Wizards.Views;

namespace DockitControls.Model
{
    public class UserMappingModel : ViewModelBase
    {
        /// <summary>
        /// Both ID fields are declared together ahead of their properties: _sourceid backs SourceID
        /// and _targetId backs TargetID.
        /// </summary>
        private string _sourceid = string.Empty;

        private string _targetId = string.Empty;
        /// <summary>
        /// The notified name is SourceID with a capital ID, matching the property, so bindings must
        /// use that exact spelling.
        /// </summary>
        public string SourceID
        {
            get { return _sourceid; }
            set
            {
                _sourceid = value;
                OnPropertyChanged("SourceID");
            }
        }

        public string TargetID
        {
            get { return _targetId; }
            set
            {
                _targetId = value;
                OnPropertyChanged("TargetID");
            }
        }

        private string _sourceName = string.Empty;
        public string SourceName
        {
            get { return _sourceName; }
            set
            {
                _sourceName = value;
                OnPropertyChanged("SourceName");
            }
        }

        private string _targetName = string.Empty;
        public string TargetName
        {
            get { return _targetName; }
            set
            {
                _targetName = value;
                OnPropertyChanged("TargetName");
            }
        }

        private string _sourceLoginName = string.Empty;
        public string SourceLoginName
        {
            get { return _sourceLoginName; }
            set
            {
                _sourceLoginName = value;
                OnPropertyChanged("SourceLoginName");
            }
        }

        private string _targetLoginName = string.Empty;
        public string TargetLoginName
        {
            get { return _targetLoginName; }
            set
            {
                _targetLoginName = value;
                OnPropertyChanged("TargetLoginName");
            }
        }

        /// <summary>
        /// Source and target values are stored independently; setting one side never copies into or
        /// clears the other.
        /// </summary>
        private string _sourceEmail = string.Empty;
        public string SourceEmail
        {
            get { return _sourceEmail; }
            set
            {
                _sourceEmail = value;
                OnPropertyChanged("SourceEmail");
            }
        }

        private string _targetEmail = string.Empty;
        public string TargetEmail
        {
            get { return _targetEmail; }
            set
            {
                _targetEmail = value;
                OnPropertyChanged("TargetEmail");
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

        private string _targetGroup = string.Empty;
        public string TargetGroup
        {
            get { return _targetGroup; }
            set
            {
                _targetGroup = value;
                OnPropertyChanged("TargetGroup");
            }
        }

        /// <summary>
        /// IsLastItem and CanEdit start false and are set only from outside; nothing here derives
        /// them from other properties.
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
        /// Uses the WPF Visibility enum, so this model is tied to WPF. Collapsed also removes the
        /// element from layout, unlike Hidden.
        /// </summary>
        private Visibility _comboVisibility = Visibility.Collapsed;

        public Visibility ComboVisibility
        {
            get { return _comboVisibility; }
            set
            {
                _comboVisibility = value;
                OnPropertyChanged("ComboVisibility");
            }
        }
    }
}
