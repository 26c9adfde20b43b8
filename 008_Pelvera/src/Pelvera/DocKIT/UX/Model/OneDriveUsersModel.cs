/*
 * Bindable record of one user in a selectable user list. It holds name, identifiers, e-mail,
 * account name, personal URL, and flags for selection and granted access. Each notifying setter
 * raises the change event for its own property only.
 */
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class OneDriveUsersModel : ViewModelBase
    {
        /// <summary>
        /// All string fields start as null, not empty, so bound text and comparisons see null until
        /// a value is assigned.
        /// </summary>
        string _userName;
        public string UserName
        {
            get
            {
                return _userName;
            }
            set
            {
                _userName = value;
                OnPropertyChanged(nameof(UserName));
            }
        }
        bool _isSelected;
        public bool IsSelected
        {
            get
            {
                return _isSelected;
            }
            set
            {
                _isSelected = value;
                OnPropertyChanged(nameof(IsSelected));
            }
        }
        string _userID;
        public string UserID
        {
            get
            {
                return _userID;
            }
            set
            {
                _userID = value;
                OnPropertyChanged(nameof(UserID));
            }
        }
        string _userEmail;
        public string UserEmail
        {
            get
            {
                return _userEmail;
            }
            set
            {
                _userEmail = value;
                OnPropertyChanged(nameof(UserEmail));
            }
        }
        string _userAccountName;
        public string UserAccountName
        {
            get
            {
                return _userAccountName;
            }
            set
            {
                _userAccountName = value;
                OnPropertyChanged(nameof(UserAccountName));
            }
        }
        string _personalUrl;
        public string PersonalUrl
        {
            get
            {
                return _personalUrl;
            }
            set
            {
                _personalUrl = value;
                OnPropertyChanged(nameof(PersonalUrl));
            }
        }

        /// <summary>
        /// Independent of IsSelected; neither setter touches the other flag.
        /// </summary>
        bool _isgranted;
        public bool IsGranted
        {
            get
            {
                return _isgranted;
            }
            set
            {
                _isgranted = value;
                OnPropertyChanged(nameof(IsGranted));
            }
        }

    
        /// <summary>The user's id in the site and the address of the user's drive.</summary>
        public string ID { get; set; }
        /// <summary>
        /// A plain auto-property like ID, so changes raise no notification and a binding keeps
        /// showing whatever value it read last.
        /// </summary>
        public string OneDriveLocation { get; set; }
    }
}
