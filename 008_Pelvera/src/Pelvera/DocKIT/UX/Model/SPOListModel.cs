/*
 * Represents one SharePoint Online entry or added item for binding, with naming, paths, type
 * labels, icon, status, upload progress, rename text and a date. As in SPListModel, most setters
 * store the field and then call OnPropertyChanged with a DockitMessages name, while
 * SPOListFullName, the SourceIndex auto-property and the public EntityState field make no call.
 * The class declares only one constructor, which takes sixteen values, so no parameterless
 * instance can be created and every instance starts with UploadState set to
 * DockitMessages.Click_HereToPause.
 */
using System;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class SPOListModel : ViewModelBase
    {
        /// <summary>
        /// _date is text, not a DateTime, and is set from the constructor's last argument.
        /// </summary>
        private string _date;
        /// <summary>
        /// String fields start as empty strings except _date, _parentSource,
        /// _addedItemsSourcePathValue, _addedItemsTargetPathValue and _rename, which start null.
        /// </summary>
        private string _spoBreadCrumbPath ="";
        private string _SPOListEntityName = "";
        private string _SPOListFileType = "";
        private string _SPListType = "";
        private string _SPOListParentUrl = "";
        private string _SPOListGuid = "";
        private string _SPOListFullName = "";
        private string _SPOListFullPath = "";
        /// <summary>
        /// _uniqueID stays Guid.Empty because the constructor does not set UniqueID.
        /// </summary>
        private Guid _uniqueID;
        private BitmapSource _SPOListIcon;
        private string _SPOListStatus = "";
        private int _SPOUniqueValue;
        private string _parentSource;
        private bool _DBClick = false;
        private string _addedItemsSourcePathValue;
        private string _TypeOfSourceValue = "";
        private string _TypeOfItemValue = "";
        private string _TypeOfListValue = "";
        private string _SPOTargetAbsoultePath = "";
        private string _progressValue = "";
        private string _uploadState = string.Empty;
        private string _size = "";
        private bool _IsEditable = false;
        private string _rename;
        /// <summary>
        /// EntityState is a public field starting at DockitMessages.entity_state; assigning it
        /// makes no change call, and nothing else in this class reads or writes it.
        /// </summary>
        public string EntityState = DockitMessages.entity_state;
        public string Date
        {
            get { return _date; }
            set
            {
                _date = value;
                OnPropertyChanged(DockitMessages.DateValue);
            }
        }
        public Guid UniqueID
        {
            get
            {
                return _uniqueID;
            }
            set
            {
                _uniqueID = value;
                OnPropertyChanged(DockitMessages.UniqueID);
            }
        }
        /// <summary>
        /// SourceIndex is an auto-property that defaults to 0 and announces no change.
        /// </summary>
        public int SourceIndex
        {
            get;
            set;
        }
        public string SPOBreadCrumbPath
        {
            get { return _spoBreadCrumbPath; }
            set
            {
                _spoBreadCrumbPath = value;
                OnPropertyChanged(DockitMessages.SpoBreadCrumbPath);
            }
        }

        public string SPOListEntityName
        {
            get { return _SPOListEntityName; }
            set
            {
                _SPOListEntityName = value;
                OnPropertyChanged(DockitMessages.SpoListEntityName);
            }
        }

        public string SPOListFileType
        {
            get { return _SPOListFileType; }
            set
            {
                _SPOListFileType = value;
                OnPropertyChanged(DockitMessages.SpoListFileType);
            }
        }

        /// <summary>
        /// This property keeps the SPListType name of the other model but passes
        /// DockitMessages.SplistType to OnPropertyChanged, a different constant from the one
        /// SPListModel uses.
        /// </summary>
        public string SPListType
        {
            get { return _SPListType; }
            set
            {
                _SPListType = value;
                OnPropertyChanged(DockitMessages.SplistType);
            }
        }

        public string SPOListParentUrl
        {
            get { return _SPOListParentUrl; }
            set
            {
                _SPOListParentUrl = value;
                OnPropertyChanged(DockitMessages.SpoListParentUrl);
            }
        }

        public BitmapSource SPOListIcon
        {
            get { return _SPOListIcon; }
            set
            {
                _SPOListIcon = value;
                OnPropertyChanged(DockitMessages.SPOListIcon);
            }
        }

        public string SPOListGuid
        {
            get { return _SPOListGuid; }
            set
            {
                _SPOListGuid = value;
                OnPropertyChanged(DockitMessages.SpoListGuid);
            }
        }

        /// <summary>
        /// This setter makes no OnPropertyChanged call, so the title stored by the constructor is
        /// not announced when it is replaced later.
        /// </summary>
        public string SPOListFullName
        {
            get { return _SPOListFullName; }
            set { _SPOListFullName = value; }
        }

        public string SPOListFullPath
        {
            get { return _SPOListFullPath; }
            set
            {
                _SPOListFullPath = value;
                OnPropertyChanged(DockitMessages.SpoListFullPath);
            }
        }

        public string SPOListStatus
        {
            get { return _SPOListStatus; }
            set
            {
                _SPOListStatus = value;
                OnPropertyChanged(DockitMessages.SpoListStatus);
            }
        }

        /// <summary>
        /// SPOUniqueValue takes the constructor's uniqueId; nothing here checks that it is unique.
        /// </summary>
        public int SPOUniqueValue
        {
            get { return _SPOUniqueValue; }
            set
            {
                _SPOUniqueValue = value;
                OnPropertyChanged(DockitMessages.SpoUniqueValue);
            }
        }

        /// <summary>
        /// ParentSource is not set by the constructor and stays null until a caller assigns it.
        /// </summary>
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
        /// DBClick takes the constructor's dbClick argument, so its field default of false is
        /// always overwritten.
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
        /// _addedItemsTargetPathValue is public, so writing it directly bypasses the change call
        /// made by AddedItemsTargetPathValue.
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

        /// <summary>
        /// SPOTargetAbsoultePath comes from targetAbsoultePath in the constructor and is kept apart
        /// from AddedItemsTargetPathValue; setting one does not change the other.
        /// </summary>
        public string SPOTargetAbsoultePath
        {
            get { return _SPOTargetAbsoultePath; }
            set
            {
                _SPOTargetAbsoultePath = value;
                OnPropertyChanged(DockitMessages.SPOTargetAbsoultePath);
            }
        }

        /// <summary>
        /// ProgressValue is text taken from progressValues; no numeric range is kept or checked.
        /// </summary>
        public string ProgressValue
        {
            get { return _progressValue; }
            set
            {
                _progressValue = value;
                OnPropertyChanged(DockitMessages.ProgressValue);
            }
        }
        public string UploadState
        {
            get { return _uploadState; }
            set
            {
                _uploadState = value;
                OnPropertyChanged(DockitMessages.UploadState);
            }
        }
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
        /// IsEditable defaults to false and RenameValue to null; neither setter touches the other.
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
        /// <summary>
        /// Copies sixteen values into the properties through their setters, so all but
        /// SPOListFullName call OnPropertyChanged: uniqueId goes to SPOUniqueValue, title to
        /// SPOListFullName, serverRelativeUrl to SPOListFullPath, addedItemStatus to SPOListStatus
        /// and spBreadCrumbPath to SPOBreadCrumbPath. UniqueID, SourceIndex, ParentSource,
        /// SPOListGuid, SPOListParentUrl, SPOListFileType, SPListType, Size, IsEditable and
        /// RenameValue keep their defaults.
        /// </summary>
        public SPOListModel(int uniqueId, string title, string entityName, string serverRelativeUrl, string addedItemSourcePath, string addedItemTargetPath, string addedItemStatus, string spBreadCrumbPath, string typeOfSource, string typeOfItem, string typeOfList, BitmapSource itemIcon, bool dbClick, string targetAbsoultePath, string progressValues, string date)
        {
            this.SPOUniqueValue = uniqueId;
            this.SPOListFullName = title;
            this.SPOListEntityName = entityName;
            this.SPOListFullPath = serverRelativeUrl;
            this.AddedItemsSourcePathValue = addedItemSourcePath;
            this.AddedItemsTargetPathValue = addedItemTargetPath;
            this.SPOListStatus = addedItemStatus;
            this.SPOBreadCrumbPath = spBreadCrumbPath;
            this.TypeOfSourceValue = typeOfSource;
            this.TypeOfItemValue = typeOfItem;
            this.TypeOfListValue = typeOfList;
            this.SPOListIcon = itemIcon;
            this.DBClick = dbClick;
            this.SPOTargetAbsoultePath = targetAbsoultePath;
            this.ProgressValue = progressValues;
            // UploadState is set to DockitMessages.Click_HereToPause here, so an instance never
            // starts with the empty UploadState its field declares.
            this.UploadState = DockitMessages.Click_HereToPause;
            this.Date = date;
        }
    }
}
