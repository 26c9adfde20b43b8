#region Namespaces

using Newtonsoft.Json;
using System;
using System.Collections.ObjectModel;
using System.DirectoryServices;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media.Imaging;
using Pelvera.SharePoint.Remoting;
using OneDriveUserAccess = Pelvera.DocKIT.UX.Model.OneDriveUserAccess;
using System.Security;
using SPUIManagement.Wizards.Views;

#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Model for a SharePoint item shown in the explorer
    /// </summary>
    public class SharePointItemModel : ViewModelBase
    {
        /// <summary>
        /// Backing fields for the bound properties; each setter raises a change notice so the
        /// explorer view refreshes.
        /// </summary>
        private Guid _uniqID;
        private string _listGuid = string.Empty;
        private string _displayName = string.Empty;
        private string _internalName = string.Empty;
        private string _serverRelativeUrl = string.Empty;
        private string _targetUrl = string.Empty;
        private string _sourceUrl = string.Empty;
        private string _siteUrl = string.Empty;
        private BitmapSource _icon;
        private string _lastItemModifiedDate;
        private SharePointItemCategory _itemCategory;
        private string _userID;
        private string _loginName;
        private string _userName;
        private string _email;
        private string _personalUrl;
        private bool _isOneDriveAvailable;
        /// <summary>
        /// Items start with the default validation message and as valid until a check says
        /// otherwise.
        /// </summary>
        private string _validationMsg = CodeComments.DefaultValidationMsg;
        private OneDriveUserAccess _userAccess;
        private string _errorMsg = string.Empty;
        private string _totalItems = string.Empty;
        private bool _isItemsAvailable;
        private SharePointItemStage _itemStage;
        private bool _isValid = true;
        private string _newFolderPath = string.Empty;
        private Guid _targetItemGUID = Guid.Empty;
        private bool _canAnimate;
        private string _description = string.Empty;
        private string _itemCount = string.Empty;
        /// <summary>
        /// Sub category defaults to Other until the item is classified.
        /// </summary>
        private SharePointItemSubCategory _itemSubCategory = SharePointItemSubCategory.Other;
        private string _webTemplate = string.Empty;
        private string _baseTemplate = string.Empty;
        private ProgressState _containsProgressState;
        private ProgressState _addItemProgressState;

        /// <summary>
        /// unique id of the item
        /// </summary>
        public Guid UniqID
        {
            get
            {
                return _uniqID;
            }
            set
            {
                _uniqID = value;
                // The notice is raised on every set, even when the value is unchanged.
                OnPropertyChanged(CodeComments.UniqID);
            }
        }

        /// <summary>
        /// list guid
        /// </summary>
        public string ListGuid
        {
            get
            {
                return _listGuid;
            }
            set
            {
                _listGuid = value;
                OnPropertyChanged(CodeComments.ListGuid);
            }
        }

        /// <summary>
        /// display name
        /// </summary>
        public string DisplayName
        {
            get
            {
                return _displayName;
            }
            set
            {
                _displayName = value;
                OnPropertyChanged(CodeComments.DisplayName);
            }
        }

        /// <summary>
        /// internal name
        /// </summary>
        public string InternalName
        {
            get
            {
                return _internalName;
            }
            set
            {
                _internalName = value;
                OnPropertyChanged(CodeComments.InternalName);
            }
        }

        /// <summary>
        /// server relative url
        /// </summary>
        public string ServerRelativeUrl
        {
            get
            {
                return _serverRelativeUrl;
            }
            set
            {
                _serverRelativeUrl = value;
                OnPropertyChanged(CodeComments.ServerRelativeUrl);
            }
        }

        /// <summary>
        /// target url
        /// </summary>
        public string TargetUrl
        {
            get
            {
                return _targetUrl;
            }
            set
            {
                _targetUrl = value;
                OnPropertyChanged(CodeComments.TargetUrl);
            }
        }

        /// <summary>
        /// source url
        /// </summary>
        public string SourceUrl
        {
            get
            {
                return _sourceUrl;
            }
            set
            {
                _sourceUrl = value;
                OnPropertyChanged(CodeComments.SourceUrl);
            }
        }

        /// <summary>
        /// site url
        /// </summary>
        public string SiteUrl
        {
            get
            {
                return _siteUrl;
            }
            set
            {
                _siteUrl = value;
                OnPropertyChanged(CodeComments.SiteUrl);
            }
        }

        /// <summary>
        /// icon of the item
        /// </summary>
        public BitmapSource Icon
        {
            get
            {
                return _icon;
            }
            set
            {
                _icon = value;
                OnPropertyChanged(CodeComments.Icon);
            }
        }

        /// <summary>
        /// last item modified date
        /// </summary>
        public string LastItemModifiedDate
        {
            get
            {
                return _lastItemModifiedDate;
            }
            set
            {
                _lastItemModifiedDate = value;
                OnPropertyChanged(CodeComments.LastItemModifiedDate);
            }
        }

        /// <summary>
        /// category of the item
        /// </summary>
        public SharePointItemCategory ItemCategory
        {
            get
            {
                return _itemCategory;
            }
            set
            {
                _itemCategory = value;
                OnPropertyChanged(CodeComments.ItemCategory);
            }
        }

        /// <summary>
        /// user id
        /// </summary>
        public string UserID
        {
            get
            {
                return _userID;
            }
            set
            {
                _userID = value;
                OnPropertyChanged(CodeComments.UserID);
            }
        }

        /// <summary>
        /// login name
        /// </summary>
        public string LoginName
        {
            get
            {
                return _loginName;
            }
            set
            {
                _loginName = value;
                OnPropertyChanged(CodeComments.LoginName);
            }
        }

        /// <summary>
        /// user name
        /// </summary>
        public string UserName
        {
            get
            {
                return _userName;
            }
            set
            {
                _userName = value;
                OnPropertyChanged(CodeComments.UserName);
            }
        }

        /// <summary>
        /// email
        /// </summary>
        public string Email
        {
            get
            {
                return _email;
            }
            set
            {
                _email = value;
                OnPropertyChanged(CodeComments.Email);
            }
        }

        /// <summary>
        /// personal url
        /// </summary>
        public string PersonalUrl
        {
            get
            {
                return _personalUrl;
            }
            set
            {
                _personalUrl = value;
                OnPropertyChanged(CodeComments.PersonalUrl);
            }
        }

        /// <summary>
        /// whether one drive is available
        /// </summary>
        public bool IsOneDriveAvailable
        {
            get
            {
                return _isOneDriveAvailable;
            }
            set
            {
                _isOneDriveAvailable = value;
                OnPropertyChanged(CodeComments.IsOneDriveAvailable);
            }
        }

        /// <summary>
        /// validation message
        /// </summary>
        public string ValidationMsg
        {
            get
            {
                return _validationMsg;
            }
            set
            {
                _validationMsg = value;
                OnPropertyChanged(CodeComments.ValidationMsg);
            }
        }

        /// <summary>
        /// user access
        /// </summary>
        public OneDriveUserAccess UserAccess
        {
            get
            {
                return _userAccess;
            }
            set
            {
                _userAccess = value;
                OnPropertyChanged(CodeComments.UserAccess);
            }
        }

        /// <summary>
        /// error message
        /// </summary>
        public string ErrorMsg
        {
            get
            {
                return _errorMsg;
            }
            set
            {
                _errorMsg = value;
                OnPropertyChanged(CodeComments.ErrorMsg);
            }
        }

        /// <summary>
        /// total items
        /// </summary>
        public string TotalItems
        {
            get
            {
                return _totalItems;
            }
            set
            {
                _totalItems = value;
                OnPropertyChanged(CodeComments.TotalItems);
            }
        }

        /// <summary>
        /// whether items are available
        /// </summary>
        public bool IsItemsAvailable
        {
            get
            {
                return _isItemsAvailable;
            }
            set
            {
                _isItemsAvailable = value;
                OnPropertyChanged(CodeComments.IsItemsAvailable);
            }
        }

        /// <summary>
        /// stage of the item
        /// </summary>
        public SharePointItemStage ItemStage
        {
            get
            {
                return _itemStage;
            }
            set
            {
                _itemStage = value;
                OnPropertyChanged(CodeComments.ItemStage);
            }
        }

        /// <summary>
        /// whether the item is valid
        /// </summary>
        public bool IsValid
        {
            get
            {
                return _isValid;
            }
            set
            {
                _isValid = value;
                OnPropertyChanged(CodeComments.IsValid);
            }
        }

        /// <summary>
        /// new folder path
        /// </summary>
        public string NewFolderPath
        {
            get
            {
                return _newFolderPath;
            }
            set
            {
                _newFolderPath = value;
                OnPropertyChanged(CodeComments.NewFolderPath);
            }
        }

        /// <summary>
        /// target item guid
        /// </summary>
        public Guid TargetItemGUID
        {
            get
            {
                return _targetItemGUID;
            }
            set
            {
                _targetItemGUID = value;
                OnPropertyChanged(CodeComments.TargetItemGUID);
            }
        }

        /// <summary>
        /// whether the item can animate
        /// </summary>
        public bool CanAnimate
        {
            get
            {
                return _canAnimate;
            }
            set
            {
                _canAnimate = value;
                OnPropertyChanged(CodeComments.CanAnimate);
            }
        }

        /// <summary>
        /// description
        /// </summary>
        public string Description
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;
                OnPropertyChanged(CodeComments.Description);
            }
        }

        /// <summary>
        /// item count
        /// </summary>
        public string ItemCount
        {
            get
            {
                return _itemCount;
            }
            set
            {
                _itemCount = value;
                OnPropertyChanged(CodeComments.ItemCount);
            }
        }

        /// <summary>
        /// sub category of the item
        /// </summary>
        public SharePointItemSubCategory ItemSubCategory
        {
            get
            {
                return _itemSubCategory;
            }
            set
            {
                _itemSubCategory = value;
                OnPropertyChanged(CodeComments.ItemSubCategory);
            }
        }

        /// <summary>
        /// web template
        /// </summary>
        public string WebTemplate
        {
            get
            {
                return _webTemplate;
            }
            set
            {
                _webTemplate = value;
                OnPropertyChanged(CodeComments.WebTemplate);
            }
        }

        /// <summary>
        /// base template
        /// </summary>
        public string BaseTemplate
        {
            get
            {
                return _baseTemplate;
            }
            set
            {
                _baseTemplate = value;
                OnPropertyChanged(CodeComments.BaseTemplate);
            }
        }

        /// <summary>
        /// progress state of the contains check
        /// </summary>
        public ProgressState ContainsProgressState
        {
            get
            {
                return _containsProgressState;
            }
            set
            {
                _containsProgressState = value;
                OnPropertyChanged(CodeComments.ContainsProgressState);
            }
        }

        /// <summary>
        /// progress state of adding the item
        /// </summary>
        public ProgressState AddItemProgressState
        {
            get
            {
                return _addItemProgressState;
            }
            set
            {
                _addItemProgressState = value;
                OnPropertyChanged(CodeComments.AddItemProgressState);
            }
        }
    }
}
