/*
 * Represents one SharePoint list entry, item or user row that a view binds to, covering naming,
 * paths, type labels, icon, status, upload progress, rename text and user-access fields in a
 * single class. Almost every property stores a private field and then calls OnPropertyChanged with
 * a DockitMessages name; SPListFullName and the auto-property SourceIndex make no call. Four
 * constructors fill different subsets: an empty one, one for a basic entry, one for a browsed
 * entry with icon and status, and one for an added item that also sets its upload state.
 * Properties a constructor does not set keep their field defaults.
 */
using System;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class SPListModel : ViewModelBase
    {
        /// <summary>
        /// Most string fields start as empty strings, but _LastItemModifiedDate, _parentSource,
        /// _addedItemsSourcePathValue, _rename, _errorMsg, _TotalItems and the user fields start
        /// null, so readers must allow for both.
        /// </summary>
        private string _spBreadCrumbPath = "";
        private string _SPListEntityName = "";
        private string _SPListFileType = "";
        private string _SPListType = "";
        private string _SPListParentUrl = "";
        private string _SPListGuid = "";
        private string _SPListFullName = "";
        private string _SPListFullPath = "";
        /// <summary>
        /// _uniqID starts as Guid.Empty and stays so until UniqID is set, since no constructor
        /// assigns it.
        /// </summary>
        private Guid _uniqID;
        private BitmapSource _SPListIcon;
        private string _SPListStatus = "";
        private int _SPUniqueValue;
        private string _LastItemModifiedDate;
        private string _parentSource;
        private bool _DBClick = false;
        private string _addedItemsSourcePathValue;
        private string _TypeOfSourceValue = "";
        private string _TypeOfItemValue = "";
        private string _TypeOfListValue = "";
        private string _SPTargetAbsoultePath = "";
        private string _progressValue = "";
        private string _uploadState = string.Empty;
        private string _size = "";
        private bool _IsEditable = false;
        private string _rename;
        private string _userID;
        private string _userEmail;
        private string _userName;
        private string _persoanlUrl;
        /// <summary>
        /// _validationMsg starts as DockitMessages.Null_UnderlineValue, the same start value
        /// RevokeUserAccessModel uses.
        /// </summary>
        private string _validationMsg = DockitMessages.Null_UnderlineValue;
        private OneDriveUserAccess _userAccess;
        private string _errorMsg;
        private string _TotalItems;

        public Guid UniqID
        {
            get
            {
                return _uniqID;
            }
            set
            {
                _uniqID = value;
                OnPropertyChanged(DockitMessages.UniqID);
            }
        }
        /// <summary>
        /// SourceIndex is an auto-property: it defaults to 0 and its setter calls no
        /// OnPropertyChanged.
        /// </summary>
        public int SourceIndex
        {
            get;
            set;
        }
        /// <summary>
        /// SPBreadCrumbPath is set by every constructor that takes arguments, each time from its
        /// spBreadCrumbPath parameter.
        /// </summary>
        public string SPBreadCrumbPath
        {
            get { return _spBreadCrumbPath; }
            set
            {
                _spBreadCrumbPath = value;
                OnPropertyChanged(DockitMessages.SPBreadCrumbPath);
            }
        }

        public string SPListEntityName
        {
            get { return _SPListEntityName; }
            set
            {
                _SPListEntityName = value;
                OnPropertyChanged(DockitMessages.SPListEntityName);
            }
        }

        public string SPListFileType
        {
            get { return _SPListFileType; }
            set
            {
                _SPListFileType = value;
                OnPropertyChanged(DockitMessages.SPListFileType);
            }
        }

        public string SPListType
        {
            get { return _SPListType; }
            set
            {
                _SPListType = value;
                OnPropertyChanged(DockitMessages.SPListType);
            }
        }

        public string SPListParentUrl
        {
            get { return _SPListParentUrl; }
            set
            {
                _SPListParentUrl = value;
                OnPropertyChanged(DockitMessages.SPListParentUrl);
            }
        }

        public BitmapSource SPListIcon
        {
            get { return _SPListIcon; }
            set
            {
                _SPListIcon = value;
                OnPropertyChanged(DockitMessages.SPListIcon);
            }
        }

        public string SPListGuid
        {
            get { return _SPListGuid; }
            set
            {
                _SPListGuid = value;
                OnPropertyChanged(DockitMessages.SPListGuid);
            }
        }

        /// <summary>
        /// This setter writes the field without calling OnPropertyChanged, unlike its neighbours,
        /// so a later assignment to SPListFullName is not announced; the values passed by the
        /// second and third constructors are in place before outside code can attach a listener.
        /// </summary>
        public string SPListFullName
        {
            get { return _SPListFullName; }
            set { _SPListFullName = value; }
        }

        public string SPListFullPath
        {
            get { return _SPListFullPath; }
            set
            {
                _SPListFullPath = value;
                OnPropertyChanged(DockitMessages.SPListFullPath);
            }
        }

        public string SPListStatus
        {
            get { return _SPListStatus; }
            set
            {
                _SPListStatus = value;
                OnPropertyChanged(DockitMessages.SPListStatus);
            }
        }

        /// <summary>
        /// SPUniqueValue is an int set by the first and third constructors; otherwise it stays 0,
        /// and nothing here checks that it is unique.
        /// </summary>
        public int SPUniqueValue
        {
            get { return _SPUniqueValue; }
            set
            {
                _SPUniqueValue = value;
                OnPropertyChanged(DockitMessages.SPUniqueValue);
            }
        }
        /// <summary>
        /// LastItemModifiedDate is kept as text rather than a DateTime, so any comparison of dates
        /// needs parsing by the caller.
        /// </summary>
        public string LastItemModifiedDate
        {
            get { return _LastItemModifiedDate; }
            set
            {
                _LastItemModifiedDate = value;
                OnPropertyChanged(DockitMessages.LastItemDate);
            }
        }
        public string ParentSource
        {
            get { return _parentSource; }
            set
            {
                _parentSource = value;
                OnPropertyChanged(DockitMessages.ParentSource);
            }
        }

        /// <summary>
        /// DBClick defaults to false and is set by the second and third constructors.
        /// </summary>
        public bool DBClick
        {
            get { return _DBClick; }
            set
            {
                _DBClick = value;
                OnPropertyChanged(DockitMessages.DBClick);
            }
        }
        public string AddedItemsSourcePathValue
        {
            get { return _addedItemsSourcePathValue; }
            set
            {
                _addedItemsSourcePathValue = value;
                OnPropertyChanged(DockitMessages.AddedItemsSourcePathValue);
            }
        }

        /// <summary>
        /// _addedItemsTargetPathValue is public, so code that writes it directly skips the
        /// OnPropertyChanged call that AddedItemsTargetPathValue makes.
        /// </summary>
        public string _addedItemsTargetPathValue;

        public string AddedItemsTargetPathValue
        {
            get { return _addedItemsTargetPathValue; }
            set
            {
                _addedItemsTargetPathValue = value;
                OnPropertyChanged(DockitMessages.AddedItemsTargetPathValue);
            }
        }

        public string TypeOfSourceValue
        {
            get { return _TypeOfSourceValue; }
            set
            {
                _TypeOfSourceValue = value;
                OnPropertyChanged(DockitMessages.TypeOfSourceValue);
            }
        }

        public string TypeOfItemValue
        {
            get { return _TypeOfItemValue; }
            set
            {
                _TypeOfItemValue = value;
                OnPropertyChanged(DockitMessages.TypeOfItemValue);
            }
        }

        public string TypeOfListValue
        {
            get { return _TypeOfListValue; }
            set
            {
                _TypeOfListValue = value;
                OnPropertyChanged(DockitMessages.TypeOfListValue);
            }
        }

        public string SPTargetAbsoultePath
        {
            get { return _SPTargetAbsoultePath; }
            set
            {
                _SPTargetAbsoultePath = value;
                OnPropertyChanged(DockitMessages.SPTargetAbsoultePath);
            }
        }

        public string ProgressValue
        {
            get { return _progressValue; }
            set
            {
                _progressValue = value;
                OnPropertyChanged(DockitMessages.ProgressValue);
            }
        }
        /// <summary>
        /// UploadState starts as string.Empty and is filled only by the fifteen-argument
        /// constructor or by a caller.
        /// </summary>
        public string UploadState
        {
            get { return _uploadState; }
            set
            {
                _uploadState = value;
                OnPropertyChanged(DockitMessages.UploadState);
            }
        }
        /// <summary>
        /// Size is text and starts empty; nothing here keeps it in step with any numeric size.
        /// </summary>
        public string Size
        {
            get { return _size; }
            set
            {
                _size = value;
                OnPropertyChanged(DockitMessages.Size);
            }
        }
        /// <summary>
        /// IsEditable and RenameValue are separate: setting IsEditable does not fill or clear
        /// RenameValue.
        /// </summary>
        public bool IsEditable
        {
            get { return _IsEditable; }
            set
            {
                _IsEditable = value;
                OnPropertyChanged(DockitMessages.IsEditable);
            }
        }
        public string RenameValue
        {
            get { return _rename; }
            set
            {
                _rename = value;
                OnPropertyChanged(DockitMessages.RenameValue);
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
        /// <summary>
        /// LoginName stores into _userEmail, so that field holds the login name given here; no
        /// other property reads or writes _userEmail.
        /// </summary>
        public string LoginName
        {
            get { return _userEmail; }
            set
            {
                _userEmail = value;
                OnPropertyChanged(DockitMessages.LoginName);
            }
        }

        public string UserName
        {
            get { return _userName; }
            set
            {
                _userName = value;
                OnPropertyChanged(DockitMessages.User_Name);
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
        /// Replacing UserAccess makes the change call; changes inside the OneDriveUserAccess object
        /// it refers to are not reported here.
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
        /// <summary>
        /// TotalItems is text; no constructor sets it, so it stays null until assigned.
        /// </summary>
        public string TotalItems
        {
            get { return _TotalItems; }
            set
            {
                _TotalItems = value;
                OnPropertyChanged(DockitMessages.TotalItems);
            }
        }
        /// <summary>
        /// The parameterless constructor leaves every field at its declared default, for example
        /// SPListType as empty and UploadState as string.Empty.
        /// </summary>
        public SPListModel()
        {
        }

        /// <summary>
        /// Sets name, path, type, breadcrumb and unique value through the property setters, so each
        /// assignment still calls OnPropertyChanged while the object is being built; every other
        /// property keeps its default, UploadState included.
        /// </summary>
        public SPListModel(string listEntityName, string listPath, string listType, string spBreadCrumbPath, int uniqueValue)
        {
            this.SPListEntityName = listEntityName;
            this.SPListFullPath = listPath;
            this.SPListType = listType;
            this.SPBreadCrumbPath = spBreadCrumbPath;
            this.SPUniqueValue = uniqueValue; ;
        }

        /// <summary>
        /// Builds a browsed entry from eleven values; listName goes to SPListFullName, whose setter
        /// makes no change call, and dbklick goes to DBClick. SPUniqueValue stays 0 and UploadState
        /// stays empty.
        /// </summary>
        public SPListModel(string listName, string listPath, string guid, BitmapSource listIcon, string status, string parentUrl, string type, string fileType, string entityName, string spBreadCrumbPath, bool dbklick)
        {
            this.SPListFullName = listName;
            this.SPListFullPath = listPath;
            this.SPListGuid = guid;
            this.SPListIcon = listIcon;
            this.SPListStatus = status;
            this.SPListParentUrl = parentUrl;
            this.SPListType = type;
            this.SPListFileType = fileType;
            this.SPListEntityName = entityName;
            this.SPBreadCrumbPath = spBreadCrumbPath;
            this.DBClick = dbklick;
        }

        /// <summary>
        /// Builds an added item from fifteen values: uniqueId goes to SPUniqueValue, title to
        /// SPListFullName, serverRelativeUrl to SPListFullPath and addedItemStatus to SPListStatus.
        /// It is the only constructor that sets UploadState, always to
        /// DockitMessages.Click_HereToPause, so an item built here starts in that state while items
        /// from the other constructors start with an empty UploadState.
        /// </summary>
        public SPListModel(int uniqueId, string title, string entityName, string serverRelativeUrl, string addedItemSourcePath, string addedItemTargetPath, string addedItemStatus, string spBreadCrumbPath, string typeOfSource, string typeOfItem, string typeOfList, BitmapSource itemIcon, bool dbClick, string targetAbsoultePath, string progressValues)
        {
            this.SPUniqueValue = uniqueId;
            this.SPListFullName = title;
            this.SPListEntityName = entityName;
            this.SPListFullPath = serverRelativeUrl;
            this.AddedItemsSourcePathValue = addedItemSourcePath;
            this.AddedItemsTargetPathValue = addedItemTargetPath;
            this.SPListStatus = addedItemStatus;
            this.SPBreadCrumbPath = spBreadCrumbPath;
            this.TypeOfSourceValue = typeOfSource;
            this.TypeOfItemValue = typeOfItem;
            this.TypeOfListValue = typeOfList;
            this.SPListIcon = itemIcon;
            this.DBClick = dbClick;
            this.SPTargetAbsoultePath = targetAbsoultePath;
            this.ProgressValue = progressValues;
            this.UploadState = DockitMessages.Click_HereToPause;
        }
    }
}
