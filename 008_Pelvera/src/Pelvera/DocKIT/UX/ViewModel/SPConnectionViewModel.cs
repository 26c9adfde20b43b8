/*
 * Backs the SharePoint connection panel by holding the source and target URL text, their
 * recent-item lists and the error messages bound to the view, and by exposing the connect command.
 * When the command runs, IsValidConnection decides whether the input is complete. If it is, the
 * typed URLs are copied into the connection URL properties, the main view model's status bar shows
 * a connecting message, the panel is locked and Connect is called; otherwise the matching error
 * texts are set. Validate checks the job name and, for on-premises migrations, the second URL.
 * CheckOneDriveHealthStatus and LoadUsersMappingFile pass the stored contexts on to the permission
 * and user mapping view models. The sibling view models sit in public fields that must be assigned
 * before the command or Validate runs.
 */
using System;
using System.Linq;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Utilities;
using System.Xml.XPath;
using System.Threading;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using Microsoft.Win32;
using System.Security.Principal;
using System.Threading.Tasks;
using System.Data;
using System.ServiceModel;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.UX.Model;
using DockitMigrator;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel : ViewModelBase
    {
        //Variable for storing connection error message
        string _urlErrorMsg = string.Empty;

        public ProjectSettings _settings;

        string _spSiteConnectionUrl = string.Empty;

        /// <summary>
        /// Must be set before the connect command or Validate runs, because both read and write it
        /// without a null check.
        /// </summary>
        public SPConnectionPanelViewModel _spConnectionPanelViewModel;
        /// <summary>
        /// The command's failure branch and Validate write its ErrorMsg without checking for null,
        /// so it must be assigned first.
        /// </summary>
        public JobDetailsViewModel _jobDetailsViewModel;
        /// <summary>
        /// Validate checks this for null, but the command's failure branch does not, so a null here
        /// makes that branch throw.
        /// </summary>
        public AzureAccountDetailsViewModel _azureAccountDetailsViewModel;
        /// <summary>
        /// Assigned by the connect command from the MainPage on screen; CheckOneDriveHealthStatus,
        /// LoadUsersMappingFile and ShowConnectingStatus all rely on it being set by then.
        /// </summary>
        public MainViewModel _mainViewModel;

        /// <summary>
        /// Both contexts are assigned as they are to the permission and user mapping view models,
        /// so those read whatever this instance holds at the moment of the hand-off.
        /// </summary>
        public SPOnlineClaimsContext _context;
        public SPClaimsContext _spContext;

        /// <summary>
        /// Filled from the main page's view model each time the connect command passes validation.
        /// </summary>
        ExplorerViewModel _explorerViewModel;

        /// <summary>
        /// Both commands are created lazily on first read of their property and reused afterwards.
        /// </summary>
        RelayCommand _spSiteConnectionCommand;
        RelayCommand _getUsersListCommand;

        /// <summary>
        /// Reads and writes SelectedRecentItem, so the text box and the recent-item selection share
        /// one value. Any edit also clears TargetErrorMsg.
        /// </summary>
        public string SPConnectionTextBoxValue
        {
            get
            {
                return SelectedRecentItem;
            }

            set
            {
                SelectedRecentItem = value;
                TargetErrorMsg = string.Empty;
            }
        }

        
        //Command for connecting to SharePoint Site and validate the connection
        public ICommand SPSiteConnection
        {
            get
            {
                return _spSiteConnectionCommand ?? (_spSiteConnectionCommand = new RelayCommand(param =>
                {
                    // For an on-premises migration, both text boxes must be non-empty; for any
                    // other type, only the command parameter must be non-null.
                    if (IsValidConnection(param))
                    {
                        TargetErrorMsg = string.Empty;
                        SourceErrorMsg = string.Empty;

                        // Assumes the main window is a MainWindow whose root container holds a
                        // MainPage; otherwise the as-casts yield null and the next line throws.
                        MainPage mainPage = (Application.Current.MainWindow as MainWindow)._RootContainer.Content as MainPage;

                        _explorerViewModel = mainPage._mainViewModel.ExplorerViewModel;
                        _mainViewModel = mainPage._mainViewModel;

                        // This check comes after the view models are cached, so a disabled button
                        // still refreshes _explorerViewModel and _mainViewModel but stops before
                        // any URL is copied or Connect is called.
                        if (!ISBtnConnectEnable)
                        {
                            return;
                        }                        

                        // The typed values are copied into the connection URL properties only
                        // here, so these hold the URLs of the latest attempt while the text boxes
                        // can keep changing.
                        SPSiteConnectionUrl = SPConnectionTextBoxValue;
                        SPOSiteConnectionUrl = SPOConnectionTextBoxValue;
                        // _mainViewModel was assigned just above, so these status updates must
                        // stay after that assignment.
                        _mainViewModel.StatusText = Resource.Connecting;
                        _mainViewModel.StatusBarVisiblity = Visibility.Visible;
                        _spConnectionPanelViewModel.IsUIEnableMode = false;

                        Connect();
                    }
                    else
                    {
                        // Example: on-premises with source "x" and target empty gives UrlErrorMsg
                        // empty and SPOUrlErrorMsg set; with both empty, both messages are set.
                        UrlErrorMsg = string.IsNullOrEmpty(SPConnectionTextBoxValue) ? Resource.SourceUrlErrorMessage2 : string.Empty;

                        // The target message is only produced for on-premises migrations, since
                        // other types never ask for the second URL.
                        SPOUrlErrorMsg = TypeOfMigration == MigrationType.SPOnPremises && string.IsNullOrEmpty(SPOConnectionTextBoxValue) ?
                                        Resource.SourceUrlErrorMessage2 : string.Empty;

                        // Job and Azure messages are cleared so that only the URL errors show
                        // after a failed connect.
                        _jobDetailsViewModel.ErrorMsg = string.Empty;

                        _azureAccountDetailsViewModel.AzureStorageNameErrorMsg = string.Empty;
                        _azureAccountDetailsViewModel.AzureStorageKeyErrorMsg = string.Empty;

                        // Re-enables the panel so the user can correct the URLs and try again.
                        _spConnectionPanelViewModel.IsUIEnableMode = true;
                    }
                }));
            }
        }

        //Method to check whether the user has entered any data in connecting control
        private bool IsValidConnection(object param)
        {
            // Example: source "a" and target "b" gives true; source "a" and target null gives
            // false.
            if (TypeOfMigration == MigrationType.SPOnPremises)
                return !string.IsNullOrEmpty(SPConnectionTextBoxValue) && !string.IsNullOrEmpty(SPOConnectionTextBoxValue);
            else
                return param != null; ;
        }

        //Variable for Btn Connect
        bool _isBtnConnect = true;

        //Property for Btn Connect
        public bool ISBtnConnectEnable
        {
            // When false, the connect command does nothing past caching the view models.
            get
            {
                return _isBtnConnect;
            }

            set
            {
                _isBtnConnect = value;
                OnPropertyChanged("ISBtnConnectEnable");
            }
        }


        // SharePoint Online Site Connection URL
        public string SPSiteConnectionUrl
        {
            get
            {
                return _spSiteConnectionUrl;
            }

            set
            {
                // The connect command writes SPConnectionTextBoxValue here just before Connect.
                // The text box setter does not touch this value.
                _spSiteConnectionUrl = value;
                OnPropertyChanged("SPSiteConnectionUrl");
            }
        }

       
        //Property for URL Error Message
        public string UrlErrorMsg
        {
            get
            {
                return _urlErrorMsg;
            }

            set
            {
                _urlErrorMsg = value;
                OnPropertyChanged("UrlErrorMsg");
            }
        }


        //Property for Source URL Error Message
        public string SourceErrorMsg
        {
            get
            {
                return _sourceUrlErrorMsg;
            }

            set
            {
                _sourceUrlErrorMsg = value;
                OnPropertyChanged("SourceErrorMsg");
            }
        }

        /// <summary>
        /// Backing field for SourceErrorMsg, which the SPO text box setter clears on every edit.
        /// </summary>
        string _sourceUrlErrorMsg = string.Empty;


        //Property for error message to be displayed after the connection is valid for Target and it is invalid for destination
        public string TargetErrorMsg
        {
            get
            {
                return _targetUrlErrorMsg;
            }

            set
            {
                _targetUrlErrorMsg = value;

                OnPropertyChanged("TargetErrorMsg");
            }
        }

        /// <summary>
        /// Backing field for TargetErrorMsg, which the source text box setter clears on every edit.
        /// </summary>
        string _targetUrlErrorMsg = string.Empty;


        //Variable for Job Name Error Message
        string _subSiteErrorMsg = string.Empty;

        //Property for Job Name Error Message
        public string JobNameErrorMsg
        {
            get
            {
                // Returns _subSiteErrorMsg; the job-name check in Validate writes
                // _jobDetailsViewModel.ErrorMsg instead of this property.
                return _subSiteErrorMsg;
            }

            set
            {
                _subSiteErrorMsg = value;

                OnPropertyChanged("JobNameErrorMsg");
            }
        }

        //Property for Azure Storage Name Error Message
        public string AzureStorageNameErrorMsg
        {
            get
            {
                return _azstoragenameErrorMsg;
            }

            set
            {
                _azstoragenameErrorMsg = value;

                OnPropertyChanged("AzureStorageNameErrorMsg");
            }
        }

        //Property for Azure Storage Key Error Message
        public string AzureStorageKeyErrorMsg
        {
            get
            {
                return _azstoragekeyErrorMsg;
            }

            set
            {
                _azstoragekeyErrorMsg = value;

                OnPropertyChanged("AzureStorageKeyErrorMsg");
            }
        }

        /// <summary>
        /// These belong to this view model. Validate and the connect command clear the messages on
        /// _azureAccountDetailsViewModel, not these.
        /// </summary>
        string _azstoragenameErrorMsg = string.Empty;
        string _azstoragekeyErrorMsg = string.Empty;

        //Variable for recent item
        ObservableCollection<RecentItem> _recentitemsList = new ObservableCollection<RecentItem>();

        //Property for recent item
        public ObservableCollection<RecentItem> RecentListItems
        {
            get
            {
                return _recentitemsList;
            }

            set
            {
                _recentitemsList = value;
                OnPropertyChanged("RecentListItems");
            }
        }

        // Variable for Selected Item Value
        RecentItem _SelectedItemValue = new RecentItem();

        //Property for Selected Item Value 
        public RecentItem SelectedItemValue
        {
            get
            {
                return _SelectedItemValue;
            }
            set
            {
                _SelectedItemValue = value;
                OnPropertyChanged("SelectedItemValue");
            }
        }
        /// <summary>
        /// Remembers the last non-null selection so that SelectedtextValue still returns it after
        /// SelectedItemValue becomes null.
        /// </summary>
        RecentItem _uploadFilePath = null;
        //Property for the selected text value
        public RecentItem SelectedtextValue
        {
            get
            {
                // Example: select item A, then clear the selection; the getter returns A, because
                // the cache is only overwritten by a non-null selection or by the setter.
                if (SelectedItemValue != null)
                {
                    _uploadFilePath = SelectedItemValue;
                }
                return _uploadFilePath;
            }

            set
            {
                _uploadFilePath = value;
                OnPropertyChanged("SelectedtextValue");
            }
        }


        //Variable for Recent Items
        ObservableCollection<string> _recentItems = new ObservableCollection<string>();

        //Property for recent items
        public ObservableCollection<string> RecentItems
        {
            get
            {
                return _recentItems;
            }

            set
            {
                _recentItems = value;
                OnPropertyChanged("RecentItems");
            }
        }

        //Variable for selected recentitem
        string _selectedRecentItem;

        /// <summary>
        /// Shared storage behind both SPConnectionTextBoxValue and SelectedRecentItemText.
        /// </summary>
        public string SelectedRecentItem
        {
            get
            {
                return _selectedRecentItem;
            }

            set
            {
                _selectedRecentItem = value;
                OnPropertyChanged("SelectedRecentItem");
            }
        }

        //Property for selected recentitem and binding to UI
        public string SelectedRecentItemText
        {
            get
            {
                return this.SelectedRecentItem;
            }
            set
            {
                string value2 = value;

                // Null or empty text is ignored entirely, so the previous selection stays in
                // place.
                if (!string.IsNullOrEmpty(value2))
                {
                    // FirstOrDefault returns null when no entry matches, so the text is added only
                    // if it is not already listed. Example: with ["a"], setting "a" adds nothing
                    // and setting "b" gives ["a","b"].
                    if (string.IsNullOrEmpty(this.RecentItems.Where(x => x.Equals(value2)).FirstOrDefault()))
                    {
                        this.RecentItems.Add(value2);
                    }

                    // The text is selected whether or not it was newly added.
                    this.SelectedRecentItem = value2;
                }
            }
        }

        /// <summary>
        /// Static, so one value is shared by every instance of this class.
        /// </summary>
        public static string SiteUrl = string.Empty;
        #region -- View Related Stuffs --

        //Variable for selected Type of Migration
        MigrationType _typeOfMigration;

        //Property for selected Type of Migration
        public MigrationType TypeOfMigration
        {
            get
            {
                return _typeOfMigration;
            }

            // The value decides whether the connect command and Validate require the second URL;
            // only SPOnPremises does.
            set
            {
                _typeOfMigration = value;
                OnPropertyChanged("TypeOfMigration");
            }
        }

        //Variable for selected Type of User
        MigrationUserType _typeOfUser;

        //Property for selected Type of User
        public MigrationUserType TypeOfUser
        {
            get
            {
                return _typeOfUser;
            }

            set
            {
                _typeOfUser = value;
                OnPropertyChanged("TypeOfUser");
            }
        }


        /// <summary>
        /// Command to Get Users to map for users to map running task
        /// </summary>
        public ICommand GetUsersListCommand
        {
            get
            {
                return _getUsersListCommand ?? (_getUsersListCommand = new RelayCommand(new Action<object>(p =>
                {
                })));
            }
        }



        //Variable for OneDrive users
        ObservableCollection<OneDriveUsersModel> _userItems = new ObservableCollection<OneDriveUsersModel>();

        //Property for OneDrive users
        public ObservableCollection<OneDriveUsersModel> UserItems
        {
            get
            {
                return _userItems;
            }

            set
            {
                _userItems = value;

                OnPropertyChanged("UserItems");
            }
        }

        //Method to show the credential dialog over the main window
        private bool ShowCredentialDialog(CredentialDialog credentialdialog)
        {
            try
            {
                // Owning the dialog by the main window keeps it above that window while the modal
                // ShowDialog call blocks.
                credentialdialog.ShowInTaskbar = false;
                credentialdialog.Owner = Application.Current.MainWindow as MainWindow;
                credentialdialog.ShowDialog();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.SPConnectionViewModel, Resource.CredentialDialogException, ex.Message);
            }

            // The method returns true whether the dialog closed normally or threw and was logged.
            return true;
        }

        //Variable for SharePoint Online URL Error Message
        string _spoUrlErrorMsg = string.Empty;

        //Property for SharePoint Online URL Error Message
        public string SPOUrlErrorMsg
        {
            get
            {
                return _spoUrlErrorMsg;
            }

            set
            {
                _spoUrlErrorMsg = value;
                OnPropertyChanged("SPOUrlErrorMsg");
            }
        }

        /// <summary>
        /// Reads and writes SelectedSPORecentItem. An edit clears SourceErrorMsg, not
        /// SPOUrlErrorMsg.
        /// </summary>
        public string SPOConnectionTextBoxValue
        {
            get
            {
                return SelectedSPORecentItem;
            }

            set
            {
                SelectedSPORecentItem = value;
                SourceErrorMsg = string.Empty;
            }
        }

        //Variable for SharePoint Online Site Connection URL
        string _spoSiteConnectionUrl = string.Empty;

        //Property for SharePoint Online Site Connection URL
        public string SPOSiteConnectionUrl
        {
            get
            {
                return _spoSiteConnectionUrl;
            }

            set
            {
                // Like SPSiteConnectionUrl, it is written by the connect command from the text box
                // value.
                _spoSiteConnectionUrl = value;
                OnPropertyChanged("SPOSiteConnectionUrl");
            }
        }

        //Variable for SharePoint Online recent items
        ObservableCollection<string> _spoRecentItems = new ObservableCollection<string>();

        //Property for SharePoint Online recent items
        public ObservableCollection<string> SPORecentItems
        {
            get
            {
                return _spoRecentItems;
            }

            set
            {
                _spoRecentItems = value;
                OnPropertyChanged("SPORecentItems");
            }
        }

        //Variable for selected SharePoint Online recent item
        string _selectedSPORecentItem;

        //Property for selected SharePoint Online recent item
        public string SelectedSPORecentItem
        {
            get
            {
                return _selectedSPORecentItem;
            }

            set
            {
                // Backing value for SPOConnectionTextBoxValue; no recent-list insertion happens
                // here, unlike SelectedRecentItemText.
                _selectedSPORecentItem = value;
                OnPropertyChanged("SelectedSPORecentItem");
            }
        }

        #endregion

        #region -- Validate -- 

        /// <summary>
        /// Returns true only when the project name passes checks and, for on-premises, the copied
        /// target URL is non-empty. Any exception is logged and gives false.
        /// </summary>
        public bool Validate()
        {
            bool result = false;
          

            try
            {
                // A non-empty name clears the job and Azure messages first, so only the message
                // from the later checks is left.
                if (!string.IsNullOrEmpty(_spConnectionPanelViewModel.projectName))
                {
                    _jobDetailsViewModel.ErrorMsg = string.Empty;
                    if (_azureAccountDetailsViewModel != null)
                    {
                        _azureAccountDetailsViewModel.AzureStorageNameErrorMsg = string.Empty;
                        _azureAccountDetailsViewModel.AzureStorageKeyErrorMsg = string.Empty;
                    }

                    // SPOSiteConnectionUrl is filled only by the connect command, so an
                    // on-premises job fails here until a connect attempt has copied a target URL;
                    // no message is shown for it.
                    if (string.IsNullOrEmpty(this.SPOSiteConnectionUrl) && this.TypeOfMigration == MigrationType.SPOnPremises)
                    {
                        UrlErrorMsg = string.Empty;
                        result = false;
                    }
                    else
                    {
                        UrlErrorMsg = string.Empty;
                        SPOUrlErrorMsg = string.Empty;

                        string url = string.Empty;
                        // The helper returns an empty string when the name is acceptable and an
                        // error message otherwise; a non-empty result is shown through
                        // SharePointOnlineItemsViewModel.
                        url = ViewModel.Validate.validation(_spConnectionPanelViewModel.projectName);

                        if (url != string.Empty)
                        {
                            SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(url);
                            result = false;
                        }
                        else
                        {
                            // A successful check also clears the panel's connection error.
                            _spConnectionPanelViewModel.SpConnectionErrorMsg = string.Empty;
                            result = true;
                        }


                        
                    }
                }
                else
                {
                    // Reached for a null or empty name, which sets the project-name error and
                    // clears the URL and Azure messages.
                    if (string.IsNullOrWhiteSpace(_spConnectionPanelViewModel.projectName))
                    {
                        _jobDetailsViewModel.ErrorMsg = Resource.ProjectNameError;
                        UrlErrorMsg = string.Empty;
                        SPOUrlErrorMsg = string.Empty;

                        if (_azureAccountDetailsViewModel != null)
                        {
                            _azureAccountDetailsViewModel.AzureStorageNameErrorMsg = string.Empty;
                            _azureAccountDetailsViewModel.AzureStorageKeyErrorMsg = string.Empty;
                        }

                        result = false;
                    }
                    else
                    {
                        UrlErrorMsg = string.Empty;
                        _jobDetailsViewModel.ErrorMsg = string.Empty;

                        if (_azureAccountDetailsViewModel != null)
                        {
                            _azureAccountDetailsViewModel.AzureStorageNameErrorMsg = string.Empty;
                            _azureAccountDetailsViewModel.AzureStorageKeyErrorMsg = string.Empty;
                        }
                        result = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // A new Guid is used for each entry, unlike ShowCredentialDialog, which logs with
                // Guid.Empty.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Resource.SPConnectionViewModel, Resource.ExcelProcessingError, ex.Message);
                result = false;
            }

            return result;
        }

        #endregion

        /// <summary>
        /// Does work only when the main frame shows the Settings view and its first hosted control
        /// is a PermissionMappingView; in every other state, nothing changes.
        /// </summary>
        void CheckOneDriveHealthStatus(bool showMessage)
        {
            try
            {
                MainWindow main = Application.Current.MainWindow as MainWindow;
                MainPage mainPage = main._RootContainer.Content as MainPage;

                // Rebuilds the MainPage lookup independently, but _mainViewModel must already be
                // set by the connect command; if it is null, the exception is caught and logged
                // below.
                if (mainPage.MainFrame.Content is Pelvera.DocKIT.UX.View.Settings)
                {
                    Pelvera.DocKIT.UX.View.Settings settings = mainPage.MainFrame.Content as Pelvera.DocKIT.UX.View.Settings;

                    if (settings != null && settings.SettingsHolderControl.Children.Count > 0)
                    {
                        if (settings.SettingsHolderControl.Children[0] is PermissionMappingView)
                        {
                            // Creates the permission mapping view model on demand, so the first
                            // call builds it and later calls reuse it.
                            if (_mainViewModel.PermissionMappingVM == null)
                            {
                                _mainViewModel.PermissionMappingVM = new PermissionMappingViewModel();
                            }
                            
                            if (_mainViewModel.PermissionMappingVM != null)
                            {
                                _mainViewModel.PermissionMappingVM._context = _context;
                                _mainViewModel.PermissionMappingVM._spContext = _spContext;
                                // A fresh token source is created for the load that starts next;
                                // the previous one is replaced without being cancelled here.
                                _mainViewModel.PermissionMappingVM.ChildrenCancelToken = new System.Threading.CancellationTokenSource();
                                // showMessage selects LoadChildren(true) over Load;
                                // LoadUsersMappingFile always passes true.
                                if (showMessage)
                                    _mainViewModel.PermissionMappingVM.LoadChildren(showMessage);
                                else
                                    _mainViewModel.PermissionMappingVM.Load();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.SPConnectionViewModel, Resource.SPCheckerLoadCheckHealthStatus, ex.Message);
            }
        }

        /// <summary>
        /// Method for Loading the User Mapping Details
        /// </summary>
        void LoadUsersMappingFile()
        {
            // The permission mapping refresh runs first, then the user mapping view model is
            // prepared and its context loaded.
            CheckOneDriveHealthStatus(true);
            // This part is outside any try block, so a null _mainViewModel throws to the caller.
            if (_mainViewModel.UserMappingVM == null)
            {
                _mainViewModel.UserMappingVM = new UserMappingViewModel();
            }
            // Links the user mapping view model back to the main view model before its context is
            // loaded.
            _mainViewModel.UserMappingVM._mainViewModel = _mainViewModel;
            LoadContext(_mainViewModel.UserMappingVM);
        }

        void LoadContext(UserMappingViewModel userMappingViewModel)
        {
            try
            {
                // A null view model makes the method do nothing.
                if (userMappingViewModel != null)
                {
                    userMappingViewModel._context = this._context;
                    userMappingViewModel.IsConnectionAvailable = true;
                    userMappingViewModel._spContext = this._spContext;
                    // The running token is cancelled before it is replaced, so work started with
                    // the old token can see the cancellation. A null ChildrenCancelToken throws
                    // here and is logged by the outer catch.
                    userMappingViewModel.ChildrenCancelToken.Cancel();
                    userMappingViewModel.ChildrenCancelToken = new System.Threading.CancellationTokenSource();
                    // The task is not awaited; its own catch logs failures, because an exception
                    // inside an unobserved task would not reach the outer catch.
                    Task tas = Task.Run(() =>
                    {
                        try
                        {
                            //UI Freeze Issue
                            userMappingViewModel.UpdateUsersInformationListPath();
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resource.UsersViewModel,
                                     Resource.UserInfoListCheckUpdate, ex.Message);
                        }
                    });
                    // Runs right away without waiting for the background update, so both proceed
                    // at the same time.
                    RunUserMapping();
                }
            }
            catch (Exception ex)
            {
                // Logs failures from the setup steps above, not from the background task.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resource.SettingsViewModel,
                    Resource.UsersMappingLoadContext, ex.Message);
            }
        }

        //Method to show the connecting status and lock the connection panel
        private void ShowConnectingStatus()
        {
            // Performs the same status and lock steps that the connect command does inline before
            // calling Connect.
            _mainViewModel.StatusText = Resource.Connecting;
            _mainViewModel.StatusBarVisiblity = Visibility.Visible;
            _spConnectionPanelViewModel.IsUIEnableMode = false;
        }
    }

}
