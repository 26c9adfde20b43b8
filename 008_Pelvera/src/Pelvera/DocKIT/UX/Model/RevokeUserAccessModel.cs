/*
 * Holds one user row for a revoke-access list: name, ID, email, account name, personal URL, a
 * selection flag, validation and error text, and a OneDriveUserAccess value. Every setter writes
 * its field and then calls OnPropertyChanged with a name from DockitMessages, with no check for an
 * unchanged value.
 */
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;


namespace  Pelvera.DocKIT.UX.Model
{
    public class RevokeUserAccessModel: ViewModelBase
    {
        #region ----Fields
        private string _userName;
        /// <summary>
        /// ValidationMsg starts as DockitMessages.Null_UnderlineValue rather than empty, so a row
        /// reads back that value until a caller replaces it; ErrorMsg starts empty and the other
        /// strings start null.
        /// </summary>
        private string _validationMsg = DockitMessages.Null_UnderlineValue;
        private bool _isSelected;
        private string _userID;
        private string _userEmail;
        private string _userAccountName;
        /// <summary>
        /// _persoanlUrl backs PersonalUrl; the field name differs from the property name, so search
        /// for the field when tracing writes.
        /// </summary>
        private string _persoanlUrl;
        private string _errorMsg = string.Empty;
        private OneDriveUserAccess _userAccess;
        #endregion

        #region ---- Properties

        public string UserName
        {
            get { return _userName; }
            set
            {
                _userName = value;
                OnPropertyChanged(DockitMessages.User_Name);
            }
        }

        public bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                _isSelected = value;
                OnPropertyChanged(DockitMessages.IsSelected);
            }
        }

        public string UserID
        {
            get { return _userID; }
            set
            {
                _userID = value;
                OnPropertyChanged(DockitMessages.User_ID);
            }
        }

        public string UserEmail
        {
            get { return _userEmail; }
            set
            {
                _userEmail = value;
                OnPropertyChanged(DockitMessages.Users_EMail);
            }
        }

        public string UserAccountName
        {
            get { return _userAccountName; }
            set
            {
                _userAccountName = value;
                OnPropertyChanged(DockitMessages.UserAccountName);
            }
        }

        public string PersonalUrl
        {
            get { return _persoanlUrl; }
            set
            {
                _persoanlUrl = value;
                OnPropertyChanged(DockitMessages.Personal_Url);
            }
        }
        public string ValidationMsg
        {
            get { return _validationMsg; }
            set
            {
                _validationMsg = value;
                OnPropertyChanged(DockitMessages.ValidationMessage);
            }
        }
        /// <summary>
        /// UserAccess holds a reference; only replacing that reference makes the change call, while
        /// changes made inside the referenced object are not reported by this setter.
        /// </summary>
        public OneDriveUserAccess UserAccess
        {
            get { return _userAccess; }
            set
            {
                _userAccess = value;
                OnPropertyChanged(DockitMessages.UserAccess);
            }
        }

        public string ErrorMsg
        {
            get { return _errorMsg; }
            set
            {
                _errorMsg = value;
                OnPropertyChanged(DockitMessages.ErrorMsg);
            }
        }
        #endregion
    }
}
