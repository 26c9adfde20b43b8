/*
 * Holds one row of a user mapping between a source and a target: IDs, display names, login names,
 * emails and groups for each side, plus flags and a visibility value that steer how the row is
 * shown and edited. Every setter stores its field and then calls OnPropertyChanged with a
 * DockitMessages name. The two sides are stored independently, so setting a source value never
 * fills or checks the matching target value.
 */
using System.Windows;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class UserMappingModel : ViewModelBase
    {
        /// <summary>
        /// All ten string fields start as empty strings, so unset IDs, names, emails and groups
        /// read back as empty rather than null.
        /// </summary>
        private string _source = string.Empty;
        private string _target = string.Empty;
        private string _sourceName = string.Empty;
        private string _targetName = string.Empty;
        private string _sourceLoginName = string.Empty;
        private string _targetLoginName = string.Empty;
        private string _sourceEmail = string.Empty;
        private string _targetEmail = string.Empty;
        private string _sourceGroup = string.Empty;
        private string _targetGroup = string.Empty;
        /// <summary>
        /// _isLastItem and _canEdit start false; nothing here keeps IsLastItem true on only one row
        /// of a list, so a caller setting it must clear it on the other rows itself.
        /// </summary>
        private bool _isLastItem;
        /// <summary>
        /// ComboVisibility starts as Visibility.Collapsed, which in WPF hides the element and frees
        /// its layout space, until a caller changes it.
        /// </summary>
        private Visibility _comboVisibility = Visibility.Collapsed;
        private bool _canEdit;
        /// <summary>
        /// _isConnectionAvailable starts true, so a new row reports a connection until a caller
        /// sets it to false.
        /// </summary>
        private bool _isConnectionAvailable = true;

        /// <summary>
        /// SourceID is backed by _source and TargetID by _target; the field names drop the ID
        /// suffix.
        /// </summary>
        public string SourceID
        {
            get
            {
                return _source;
            }
            set
            {
                _source = value;
                OnPropertyChanged(DockitMessages.SourceId);
            }
        }
        public string TargetID
        {
            get
            {
                return _target;
            }
            set
            {
                _target = value;
                OnPropertyChanged(DockitMessages.TargetID);
            }
        }
        public string SourceName
        {
            get
            {
                return _sourceName;
            }
            set
            {
                _sourceName = value;
                OnPropertyChanged(DockitMessages.SourceName);
            }
        }
        public string TargetName
        {
            get
            {
                return _targetName;
            }
            set
            {
                _targetName = value;
                OnPropertyChanged(DockitMessages.TargetName);
            }
        }

        /// <summary>
        /// The login-name, email and group setters pass DockitMessages constants whose names differ
        /// from the property names, such as SloginName and TextSemail, so renaming a property here
        /// does not change the name these setters pass.
        /// </summary>
        public string SourceLoginName
        {
            get
            {
                return _sourceLoginName;
            }
            set
            {
                _sourceLoginName = value;
                OnPropertyChanged(DockitMessages.SloginName);
            }
        }

        public string TargetLoginName
        {
            get
            {
                return _targetLoginName;
            }
            set
            {
                _targetLoginName = value;
                OnPropertyChanged(DockitMessages.TloginName);
            }
        }

        public string SourceEmail
        {
            get
            {
                return _sourceEmail;
            }
            set
            {
                _sourceEmail = value;
                OnPropertyChanged(DockitMessages.TextSemail);
            }
        }

        public string TargetEmail
        {
            get
            {
                return _targetEmail;
            }
            set
            {
                _targetEmail = value;
                OnPropertyChanged(DockitMessages.TextTemail);
            }
        }
        public string SourceGroup
        {
            get
            {
                return _sourceGroup;
            }
            set
            {
                _sourceGroup = value;
                OnPropertyChanged(DockitMessages.TextSgroup);
            }
        }


        public string TargetGroup
        {
            get
            {
                return _targetGroup;
            }
            set
            {
                _targetGroup = value;
                OnPropertyChanged(DockitMessages.TextTgroup);
            }
        }

        public bool IsLastItem
        {
            get
            { 
                return _isLastItem;
            }
            set
            {
                _isLastItem = value;
                OnPropertyChanged(DockitMessages.IsLastItem);
            }
        }

        /// <summary>
        /// ComboVisibility takes any Visibility value, and CanEdit is a separate flag; setting one
        /// does not update the other.
        /// </summary>
        public System.Windows.Visibility ComboVisibility
        {
            get { return _comboVisibility; }
            set
            {
                _comboVisibility = value;
                OnPropertyChanged(DockitMessages.ComboVisibility);
            }
        }
        public bool CanEdit
        {
            get { return _canEdit; }
            set
            {
                _canEdit = value;
                OnPropertyChanged(DockitMessages.CanEdit);
            }
        }

        public bool IsConnectionAvailable
        {
            get { return _isConnectionAvailable; }
            set
            {
                _isConnectionAvailable = value;
                OnPropertyChanged(DockitMessages.IsConnectionAvailable);
            }
        }
    }
}
